' Loads one customer record by its number from either a MySQL database or a local Access file, and
' counts rows in the class's table for an optional filter. The constructor picks the source
' through cEinst.isMysql and calls the matching Read method. Each Read method queries by Nr and
' hands the first row to the matching FillFromDataReader method, which copies the columns into the
' object's fields. NoMatch is shared state: it is set before each read and cleared once a row has
' been mapped. Errors are not thrown to callers; they are written both to the error log and
' through cWSLog.
Imports System.Data.SqlClient
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.SqlDbType

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.ServiceModel

''' <summary>
''' Liste der AnlagenTypen aufbauen
''' </summary>
Partial Public Class Tab_AnlagenTypenList
End Class

''' <summary>
''' Einen Datensatz der Kunden
''' </summary>
Partial Public Class Tab_Kdn

    ''' <summary>
    ''' Any exception from the chosen read is logged here, so a caller only sees an unfilled object
    ''' with NoMatch still set.
    ''' </summary>
    Sub New(ByVal _Nr As Integer)
        MyBase.New()

        Dim cFunc As String = "Sub Tab_Kdn.new " & _Nr

        Try
            Nr = _Nr
            If cEinst.isMysql Then
                Read_MySQL(Nr)
            Else
                Read_Access(Nr)
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", cFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' NoMatch is set to true first, so the result is false when no row exists, when conn is
    ''' Nothing, or when opening or reading fails.
    ''' </summary>
    Public Function Read_MySQL(ByVal _Nr As Integer) As String
        Dim sFunc As String = "Function Tab_Kdn.Read " & _Nr

        Try
            Nr = _Nr
            NoMatch = True
            Dim conn = modDB.GetNewConnByTable_Mysql("Kdn")

            If IsNothing(conn) Then
            Else
                Using conn
                    Dim sqlString As String = "SELECT * FROM Kdn WHERE Nr = " & Nr & ""
                    Using sqlCmd As MySqlCommand = New MySqlCommand(sqlString, conn)
                        Try
                            conn.Open()
                            Dim reader As MySqlDataReader = sqlCmd.ExecuteReader()
                            ' The loop ends after the first row, so at most one record is mapped
                            ' even if several rows share the same Nr.
                            While reader.Read()
                                FillFromDataReader_MySQL(reader)
                                ' NoMatch is cleared only after mapping returns, so a row counts
                                ' as found even when the mapping logged an error partway through.
                                NoMatch = False
                                Exit While
                            End While
                            conn.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Does the same as Read_MySQL but builds its own connection to the Access file instead of
    ''' asking modDB for one.
    ''' </summary>
    Public Function Read_Access(ByVal _Nr As Integer) As String
        Dim sFunc As String = "Function Tab_Kdn.Read " & _Nr

        Try
            Nr = _Nr
            NoMatch = True

            '--- Kundentabelle
            Dim connstring As String =
                "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & cEinst.ExpMDBPath & "Adressen.mdb"

            Dim conn As OleDbConnection = New OleDbConnection(connstring)

            If IsNothing(conn) Then
            Else
                Using conn
                    Dim sqlString As String = "SELECT * FROM Kdn WHERE Nr = " & Nr & ""
                    Using sqlCmd As OleDbCommand = New OleDbCommand(sqlString, conn)
                        Try
                            conn.Open()
                            Dim reader As OleDbDataReader = sqlCmd.ExecuteReader()
                            While reader.Read()
                                FillFromDataReader_Access(reader)
                                NoMatch = False
                                Exit While
                            End While
                            conn.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Columns are read in a fixed order; if one lookup throws, the fields before it already hold
    ''' the new row's values and the ones after it keep their old values.
    ''' </summary>
    Public Function FillFromDataReader_Access(ByVal dr As OleDbDataReader) As Boolean
        Dim sFunc As String = "Function Tab_Kdn.FillFromDataReader "

        Try

            Nr = col_int(dr, "Nr")
            Matchcode = col_Str(dr, "Matchcode", 0)
            Anrede = col_Str(dr, "Anrede", 0)
            Name1 = col_Str(dr, "Name1", 0)
            Name2 = col_Str(dr, "Name2", 0)
            Name3 = col_Str(dr, "Name3", 0)
            Strasse = col_Str(dr, "Straße", 0)
            SPLZ = col_Str(dr, "S-PLZ", 0)
            SOrt = col_Str(dr, "S-Ort", 0)
            Ansprechpartner = col_Str(dr, "Ansprechpartner", 0)
            Briefanrede = col_Str(dr, "Briefanrede", 0)
            Tel1 = col_Str(dr, "Tel1", 0)
            Tel2 = col_Str(dr, "Tel2", 0)
            Tel3 = col_Str(dr, "Tel3", 0)
            Tel4 = col_Str(dr, "Tel4", 0)
            Fax = col_Str(dr, "Fax", 0)
            Bemerkungen = col_Str(dr, "Bemerkungen", 0)
            Hinweis = col_Str(dr, "Hinweis", 0)
            MwSt = col_dbl(dr, "MwSt")
            KzMwStAnwenden = col_bool(dr, "KzMwStAnwenden")
            ArtikelTreeID = col_int(dr, "ArtikelTreeID")

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

        ' This returns NoMatch as it stands on entry. Both Read methods ignore this value and
        ' clear NoMatch themselves after the call.
        Return Not NoMatch

    End Function


    ''' <summary>
    ''' Maps the same columns under the same names as the Access version, so a column change has to
    ''' be made in both methods.
    ''' </summary>
    Public Function FillFromDataReader_MySQL(ByVal dr As MySqlDataReader) As Boolean
        Dim sFunc As String = "Function Tab_Kdn.FillFromDataReader "

        Try

            Nr = col_int(dr, "Nr")
            Matchcode = col_Str(dr, "Matchcode", 0)
            Anrede = col_Str(dr, "Anrede", 0)
            Name1 = col_Str(dr, "Name1", 0)
            Name2 = col_Str(dr, "Name2", 0)
            Name3 = col_Str(dr, "Name3", 0)
            Strasse = col_Str(dr, "Straße", 0)
            SPLZ = col_Str(dr, "S-PLZ", 0)
            SOrt = col_Str(dr, "S-Ort", 0)
            Ansprechpartner = col_Str(dr, "Ansprechpartner", 0)
            Briefanrede = col_Str(dr, "Briefanrede", 0)
            Tel1 = col_Str(dr, "Tel1", 0)
            Tel2 = col_Str(dr, "Tel2", 0)
            Tel3 = col_Str(dr, "Tel3", 0)
            Tel4 = col_Str(dr, "Tel4", 0)
            Fax = col_Str(dr, "Fax", 0)
            Bemerkungen = col_Str(dr, "Bemerkungen", 0)
            Hinweis = col_Str(dr, "Hinweis", 0)
            MwSt = col_dbl(dr, "MwSt")
            KzMwStAnwenden = col_bool(dr, "KzMwStAnwenden")
            ArtikelTreeID = col_int(dr, "ArtikelTreeID")

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' The caller owns conn and must pass it closed, because Open is called here and throws on an
    ''' already open connection; it is closed again but not disposed.
    ''' </summary>
    Public Function Get_Count_Mysql(ByVal conn As MySqlConnection, ByVal filter As String) As Integer
        Dim retval As Integer = 0

        Try
            Dim sSQl As String
            ' TableName comes from the class and is not set by the code shown here.
            sSQl = "SELECT COUNT(Nr) FROM " & TableName


            ' The filter is inserted as raw WHERE-clause text, so it must be valid SQL for the
            ' target database; an empty filter counts every row.
            If filter <> "" Then
                sSQl = sSQl & " WHERE " & filter
            End If

            Using sqlCmd As MySqlCommand = New MySqlCommand(sSQl, conn)
                Try
                    conn.Open()
                    ' ExecuteScalar returns an object that is converted implicitly to Integer; any
                    ' failure leaves retval at 0, so 0 can mean either an empty result or an
                    ' error.
                    retval = sqlCmd.ExecuteScalar()

                    conn.Close()
                Catch ex As Exception
                    ' The connection is closed here so that the
                    ' caller also gets it back closed after an error.
                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try
            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

        Return retval

    End Function


    ''' <summary>
    ''' Works the same as Get_Count_Mysql but for an OleDb connection, including the rule that conn
    ''' must arrive closed and is handed back closed.
    ''' </summary>
    Public Function Get_Count_Access(ByVal conn As OleDbConnection, ByVal filter As String) As Integer
        Dim retval As Integer = 0

        Try
            Dim sSQl As String
            sSQl = "SELECT COUNT(Nr) FROM " & TableName


            If filter <> "" Then
                sSQl = sSQl & " WHERE " & filter
            End If

            Using sqlCmd As OleDbCommand = New OleDbCommand(sSQl, conn)
                Try
                    conn.Open()
                    retval = sqlCmd.ExecuteScalar()

                    conn.Close()
                Catch ex As Exception
                    ' As in the MySQL version, the connection is closed after an error so the
                    ' caller gets it back in the state it was passed in.
                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try
            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

        ' A value of 0 is returned both for no matching rows and for a failed query, and only the
        ' failure is written to the error log.
        Return retval

    End Function
End Class
