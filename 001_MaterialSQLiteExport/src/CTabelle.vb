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
Public Class Tab_AnlagenTypenList
    Public Property OK As Boolean = False
    Public Property items As New List(Of Tab_AnlagenTypen)

    ''' <summary>
    ''' Errors while loading are only logged, so callers must check items to see what was loaded.
    ''' </summary>
    Sub New(ByVal sFilter As String)
        Dim cFunc As String = "Sub Tab_AnlagenTypenList.new " & sFilter
        Try
            Fill(sFilter)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", cFunc, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub


    Public Function Fill(ByVal sFilter As String) As Boolean
        Dim sFunc As String = "Function Tab_AnlagenTypenList.Fill "
        Dim retval As Boolean = False

        Try

            OK = False
            ' Cleared first so that calling Fill again replaces the list instead of appending to
            ' it.
            items.Clear()

            Dim sSQL As String

            sSQL = "SELECT AnlTypeID, AnlTypeBez, " &
                    "AnlFld01, AnlFld02, AnlFld03, AnlFld04, AnlFld05, AnlFld06, AnlFld07, AnlFld08, AnlFld09, AnlFld10, " &
                    "AnlFld11, AnlFld12, AnlFld13, AnlFld14, AnlFld15, AnlFld16, AnlFld17, AnlFld18, AnlFld19, AnlFld20, " &
                    "AnlFld21, AnlFld22, AnlFld23, AnlFld24, AnlFld25, AnlFld26, AnlFld27, AnlFld28, AnlFld29, AnlFld30, " &
                    "AnlFld31, AnlFld32, AnlFld33, AnlFld34, AnlFld35, AnlFld36, AnlFld37, AnlFld38, AnlFld39, AnlFld40, " &
                    "AnlFld41, AnlFld42, AnlFld43, AnlFld44, AnlFld45, AnlFld46, AnlFld47, AnlFld48, AnlFld49, AnlFld50, " &
                    "AnlFld51, AnlFld52, AnlFld53, AnlFld54, AnlFld55, AnlFld56, AnlFld57, AnlFld58, AnlFld59, AnlFld60, " &
                    "MesswFld01, MesswFld02, MesswFld03, MesswFld04, MesswFld05, MesswFld06, MesswFld07, MesswFld08, MesswFld09, MesswFld10, " &
                    "MesswFld11, MesswFld12, MesswFld13, MesswFld14, MesswFld15, MesswFld16, MesswFld17, MesswFld18, MesswFld19, MesswFld20, " &
                    "MesswFld21, MesswFld22, MesswFld23, MesswFld24, MesswFld25, MesswFld26, MesswFld27, MesswFld28, MesswFld29, MesswFld30, " &
                    "MesswFld31, MesswFld32, MesswFld33, MesswFld34, MesswFld35, MesswFld36, MesswFld37, MesswFld38, MesswFld39, MesswFld40, " &
                    "MesswFld41, MesswFld42, MesswFld43, MesswFld44, MesswFld45, MesswFld46, MesswFld47, MesswFld48, MesswFld49, MesswFld50, " &
                    "MesswFld51, MesswFld52, MesswFld53, MesswFld54, MesswFld55, MesswFld56, MesswFld57, MesswFld58, MesswFld59, MesswFld60 " &
                    " FROM AnlagenTypen "

            ' sFilter is appended as raw SQL after WHERE, so it must be a complete condition in
            ' the database's own syntax. An empty or Nothing filter (Len gives 0) loads all rows.
            If VB.Len(sFilter) <> 0 Then
                sSQL = sSQL & " WHERE " & sFilter
            End If

            retval = Fill_U(sSQL)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return retval

    End Function

    Public Function Fill_U(ByVal SQL As String) As Boolean
        Dim sFunc As String = "Function Tab_AnlagenTypenList.Fill_U "
        Dim retval As Boolean = False

        Try

            Dim dt As New DataTable

            Dim OK As Boolean = DT_FromSQL(dt, SQL, "AnlagenTypen", "AnlagenTypen")

            If OK Then
                ' Durchsuchen der Datasets
                For Each row In dt.Rows

                    Dim tab As New Tab_AnlagenTypen

                    tab.AnlTypeID = c_int(row("AnlTypeID"))
                    tab.AnlTypeBez = c_str(row("AnlTypeBez"))

                    ' Column names are built from the index with two digits, e.g. i = 7 reads
                    ' "AnlFld07" and i = 12 reads "MesswFld12". Every index up to AnlFldCount and
                    ' MesswFldCount must exist as a column in the result, otherwise the row lookup
                    ' throws.
                    For i As Object = 1 To tab.AnlFldCount Step 1
                        tab.AnlFld(i) = c_str(row("AnlFld" & VB.Format(i, "00")))
                    Next

                    For i As Object = 1 To tab.MesswFldCount Step 1
                        tab.MesswFld(i) = c_str(row("MesswFld" & VB.Format(i, "00")))
                    Next

                    items.Add(tab)

                Next
                ' True means the query ran. An empty result still gives True, with no items.
                retval = True
            End If

        Catch ex As Exception
            ' A failure partway through the rows keeps the rows already added in items and returns
            ' False.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return retval

    End Function

End Class

''' <summary>
''' Einen Datensatz der Kunden
''' </summary>
Public Class Tab_Kdn

    ''' <summary>
    ''' + Wird gesetzt, wenn bei der Abfrage "Loop" kein Record mehr gefunden wurde
    ''' </summary>
    Public Property EOF As Boolean = False
    ''' <summary>
    ''' + Name der Tabelle
    ''' </summary>
    Public Property TableName As String = "Kdn"
    ''' <summary>
    ''' + Gibt an, ob ein passender Datensatz gefunden wurde
    ''' </summary>
    Public Property NoMatch As Boolean = False
    ''' <summary>
    ''' + Ifd. Nummer des Kunden
    ''' </summary>
    Public Property Nr As Integer = 0

    Public Property Matchcode As String = ""
    Public Property Anrede As String = ""
    Public Property Name1 As String = ""
    Public Property Name2 As String = ""
    Public Property Name3 As String = ""
    Public Property Strasse As String = ""
    Public Property SPLZ As String = ""                                         'Straße Plz
    Public Property SOrt As String = ""                                         'Straße Ort
    Public Property Ansprechpartner As String = ""
    Public Property Briefanrede As String = ""
    Public Property Tel1 As String = ""
    Public Property Tel2 As String = ""
    Public Property Tel3 As String = ""
    Public Property Tel4 As String = ""
    Public Property Fax As String = ""
    Public Property Bemerkungen As String = ""
    Public Property Hinweis As String = ""
    Public Property MwSt As Double = 0.0
    Public Property KzMwStAnwenden As Boolean = False
    Public Property ArtikelTreeID As Integer = 0 'Vererbungs-Basis-ID um die Tarifgruppen für Standorte beim Kunden ermitteln zu können


    ''' <summary>
    ''' New - ohne Parameterübergabe
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal _Nr As Integer)
        MyBase.New()

        Dim cFunc As String = "Sub Tab_Kdn.new " & CStr(_Nr)

        Try
            Nr = _Nr
            ' The setting picks the backend. Both paths read table Kdn into the same properties.
            If cEinst.isMysql Then
                Read_MySQL(Nr)
            Else
                Read_Access(Nr)
            End If

        Catch ex As Exception
            ' Errors are only logged, so after construction NoMatch tells whether a record was
            ' loaded.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", cFunc, "", 1, ex.Message, ex.StackTrace)
        End Try

    End Sub

    Public Function Read_MySQL(ByVal _Nr As Integer) As String
        Dim sFunc As String = "Function Tab_Kdn.Read " & CStr(_Nr)

        Try
            Nr = _Nr
            ' Set before the query so that a missing row, a missing connection or any error leaves
            ' NoMatch True.
            NoMatch = True
            Dim conn = modDB.GetNewConnByTable_Mysql("Kdn")

            ' When no connection is returned for table Kdn, nothing is read and the result is
            ' False.
            If IsNothing(conn) Then
            Else
                Using conn
                    Dim sqlString As String = "SELECT * FROM Kdn WHERE Nr = " & CStr(Nr) & ""
                    Using sqlCmd As MySqlCommand = New MySqlCommand(sqlString, conn)
                        Try
                            conn.Open()
                            Dim reader As MySqlDataReader = sqlCmd.ExecuteReader()
                            ' Only the first matching row is used. Further rows with the same Nr
                            ' are ignored.
                            While reader.Read()
                                FillFromDataReader_MySQL(reader)
                                ' Set only after the fill returns. Errors inside the fill are
                                ' logged there, so the row still counts as found even if some
                                ' fields kept their earlier values.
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

    Public Function Read_Access(ByVal _Nr As Integer) As String
        Dim sFunc As String = "Function Tab_Kdn.Read " & CStr(_Nr)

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
                    Dim sqlString As String = "SELECT * FROM Kdn WHERE Nr = " & CStr(Nr) & ""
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

    Public Function FillFromDataReader_Access(ByVal dr As OleDbDataReader) As Boolean
        Dim sFunc As String = "Function Tab_Kdn.FillFromDataReader "
        Dim retval As Boolean = False

        Try

            ' Column names keep the database spelling, including "Straße", "S-PLZ" and "S-Ort".
            ' This reader and FillFromDataReader_MySQL must map the same columns.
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


    Public Function FillFromDataReader_MySQL(ByVal dr As MySqlDataReader) As Boolean
        Dim sFunc As String = "Function Tab_Kdn.FillFromDataReader "
        Dim retval As Boolean = False

        Try

            ' Keep in step with FillFromDataReader_Access: the same columns map to the same
            ' properties.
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
    ''' The caller owns conn. It must be passed in closed, because Open on an already open
    ''' connection throws. It is closed again here but not disposed.
    ''' </summary>
    Public Function Get_Count_Mysql(ByVal conn As MySqlConnection, ByVal filter As String) As Integer
        Dim retval As Integer = 0

        Try
            Dim sSQl As String
            ' TableName defaults to "Kdn". The filter is appended as raw SQL after WHERE, and an
            ' empty filter counts all rows.
            sSQl = "SELECT COUNT(Nr) FROM " & TableName


            If filter <> "" Then
                sSQl = sSQl & " WHERE " & filter
            End If

            Using sqlCmd As MySqlCommand = New MySqlCommand(sSQl, conn)
                Try
                    conn.Open()
                    ' COUNT(Nr) counts only rows where Nr is not NULL. The scalar result is
                    ' converted implicitly to Integer.
                    retval = sqlCmd.ExecuteScalar()

                    conn.Close()
                Catch ex As Exception
                    ' State 0 is ConnectionState.Closed. The connection is closed here so that the
                    ' caller also gets it back closed after an error.
                    If conn.State <> 0 Then
                        conn.Close()
                    End If
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try
            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

        ' On any error the result is 0, the same value an empty table gives.
        Return retval

    End Function


    ''' <summary>
    ''' Same rules as Get_Count_Mysql, here for an OleDb connection.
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
                    If conn.State <> 0 Then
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
End Class
