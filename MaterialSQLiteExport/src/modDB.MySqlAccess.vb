' Creates MySQL or Access (OLE DB, ACE 12.0 provider) connections and runs simple reads against
' whichever backend cEinst.isMysql selects. A table name is mapped to its database, either a MySQL
' database name from cEinst or an .MDB file under cEinst.PathDatenMDB, and the connection helpers
' feed the single-value and DataTable readers. The connection, value and DataTable methods catch
' every exception, log it to both WriteErrorLog and cWSLog, and return a default (Nothing, "" or
' False) instead of throwing, so callers must check results. Connections are returned unopened,
' and the query methods dispose them through Using.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Partial Module modDB


#Region "Connections"
    ''' <summary>
    ''' Builds an unopened connection from the string cEinst.GetConnStr returns for the database
    ''' name; if construction throws, the error is logged and Nothing is returned, so callers test
    ''' for Nothing before use.
    ''' </summary>
    Public Function GetNewConnection_Mysql(database As String) As MySqlConnection
        Dim rIDENT As String = "Function modDB.GetNewConnection " & database
        Dim Ret As MySqlConnection = Nothing

        Try
            Dim connString = cEinst.GetConnStr(database)
            Ret = New MySqlConnection(connString)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function
    ''' <summary>
    ''' sFileMDB must be a full file path; it is appended verbatim as the Data Source of the ACE
    ''' connection string.
    ''' </summary>
    Public Function GetNewConnection_Access(sFileMDB As String) As OleDbConnection
        Dim rIDENT As String = "Function modDB.GetNewConnection " & sFileMDB
        Dim Ret As OleDbConnection = Nothing

        Try
            Dim connString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & sFileMDB
            Ret = New OleDbConnection(connString)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function


    ''' <summary>
    ''' The database comes from GetDBByTable_Mysql, so for a table outside its lists the name passed
    ''' to GetConnStr is empty.
    ''' </summary>
    Public Function GetNewConnByTable_Mysql(table As String) As MySqlConnection
        Dim rIDENT As String = "Function modDB.GetNewConnByTable " & table
        Dim Ret As MySqlConnection = Nothing
        Try
            Dim db As String = GetDBByTable_Mysql(table)
            Dim connString = cEinst.GetConnStr(db)
            Ret = New MySqlConnection(connString)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' The table name selects one of the three MDB files built by GetDBByTable_Access; an unlisted
    ''' table leaves Data Source empty.
    ''' </summary>
    Public Function GetNewConnByTable_Access(table As String) As OleDbConnection
        Dim rIDENT As String = "Function modDB.GetNewConnByTable " & table
        Dim Ret As OleDbConnection = Nothing
        Try
            Dim database = GetDBByTable_Access(table)
            Dim connString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & database
            Ret = New OleDbConnection(connString)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

#End Region

#Region "Allgemeine Tabellenabfragen "

    ''' <summary>
    ''' Returns the Field value of the first matching row, or "" when no row matches or any step
    ''' fails, so an empty result cannot be told apart from an error.
    ''' </summary>
    Public Function Stdrdwerte_Get(Table As String, Field As String, Filter As String) As String
        Dim rIDENT As String = "Function modDB.Table_GetValue " & Table & " " & Field & " " & Filter
        Dim Ret As String = ""

        Try
            ' Only the MySQL path takes the database from settings (MySQL_DB_Daten); the Access
            ' path always reads Daten.MDB.
            If cEinst.isMysql Then
                Ret = Stdrdwerte_Get_MySQL(Table, Field, Filter, cEinst.MySQL_DB_Daten)
            Else
                Ret = Stdrdwerte_Get_Access(Table, Field, Filter)
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

    Public Function Stdrdwerte_Get_MySQL(Table As String, Field As String, Filter As String, database As String) As String
        Dim rIDENT As String = "Function modDB.Table_GetValue " & Table & " " & Field & " " & Filter
        Dim Ret As String = ""

        Try
            Dim Conn As MySqlConnection = GetNewConnection_Mysql(database)
            If Not IsNothing(Conn) Then
                Using Conn
                    ' Field, Table and Filter are concatenated verbatim, so Filter must be a
                    ' complete WHERE condition already quoted for MySQL, for example "Nr = 5".
                    Dim SQL As String = "SELECT " & Field & " FROM " & Table & " WHERE " & Filter
                    Using cmd As New MySqlCommand(SQL, Conn)
                        ' This inner Try catches failures while opening or reading; the outer one
                        ' catches errors raised before that, such as creating the command.
                        Try
                            Conn.Open()

                            Dim dr As MySqlDataReader
                            dr = cmd.ExecuteReader()
                            ' Exit Do below limits the read to the first row; later matching rows
                            ' are ignored.
                            Do While dr.Read
                                ' The SELECT may quote the column in backticks, but the reader
                                ' knows the bare name, so "`Bez`" is selected and then looked up
                                ' as dr("Bez").
                                Field = Field.Replace("`", "")
                                Ret = c_str(dr(Field).ToString)
                                Exit Do
                            Loop
                            ' Close runs only on success; after an error the enclosing Using
                            ' disposes the connection.
                            Conn.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
                        End Try

                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

    Public Function Stdrdwerte_Get_Access(Table As String, Field As String, Filter As String) As String
        Dim rIDENT As String = "Function modDB.Table_GetValue " & Table & " " & Field & " " & Filter
        Dim Ret As String = ""
        Try
            ' The path is a plain concatenation, so PathDatenMDB must end with a directory
            ' separator.
            Dim Conn As OleDbConnection = GetNewConnection_Access(cEinst.PathDatenMDB & "Daten.MDB")
            If Not IsNothing(Conn) Then
                Using Conn
                    ' As in the MySQL variant, Filter is inserted as-is and must use Access
                    ' syntax.
                    Dim SQL As String = "SELECT " & Field & " FROM " & Table & " WHERE " & Filter
                    Using cmd As New OleDbCommand(SQL, Conn)
                        Try
                            Conn.Open()

                            Dim dr As OleDbDataReader
                            dr = cmd.ExecuteReader()
                            Do While dr.Read
                                ' Access quotes identifiers in brackets, so "[Bez]" is reduced to
                                ' "Bez" for the reader lookup.
                                Field = Field.Replace("[", "")
                                Field = Field.Replace("]", "")
                                Ret = c_str(dr(Field).ToString)
                                Exit Do
                            Loop
                            Conn.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
                        End Try

                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function


    ''' <summary>
    ''' Maps a table name to one of three MySQL databases (addresses, material, set); a name outside
    ''' the lists returns "".
    ''' </summary>
    Public Function GetDBByTable_Mysql(sTable) As String
        Dim rIDENT As String = "Function modDB.GetDBByTable " & sTable
        Dim Ret As String = ""

        Try
            Select Case sTable
                Case "Kdn", "KdnObj", "Lf", "MitarbMobilAndroid", "MitarbBuero", "Mitarb", "KalenderTermine", "Anlagen", "AnlagenMesswerte", "AnlagenTypen"
                    Ret = cEinst.MySQL_DB_Adressen

                Case "zME", "Artikel"
                    Ret = cEinst.MySQL_DB_Material

                Case "ArtikelDimtexte", "ArtikelLangtexte"
                    Ret = cEinst.MySQL_DB_Set

            End Select

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' Must list the same tables as GetDBByTable_Mysql, mapped here to Adressen.MDB, Material.MDB
    ''' or Set.MDB; a table added to one function but not the other resolves on only one backend.
    ''' </summary>
    Public Function GetDBByTable_Access(sTable) As String
        Dim rIDENT As String = "Function modDB.GetDBByTable " & sTable
        Dim Ret As String = ""

        Try
            Select Case sTable
                Case "Kdn", "KdnObj", "Lf", "MitarbMobilAndroid", "MitarbBuero", "Mitarb", "KalenderTermine", "Anlagen", "AnlagenMesswerte", "AnlagenTypen"
                    Ret = cEinst.PathDatenMDB & "Adressen.MDB"

                Case "zME", "Artikel"
                    Ret = cEinst.PathDatenMDB & "Material.MDB"

                Case "ArtikelDimtexte", "ArtikelLangtexte"
                    Ret = cEinst.PathDatenMDB & "Set.MDB"

            End Select

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' Fills DT with the result of SQL, where ConnTable only chooses the database and TableName
    ''' names the resulting DataTable; returns True on success, otherwise False with DT left
    ''' unassigned.
    ''' </summary>
    Public Function DT_FromSQL(ByRef DT As DataTable, SQL As String, TableName As String, ConnTable As String) As Boolean
        Dim rIDENT As String = "Function modDB.DS_AddTableFromSQL " & SQL
        Dim Ret As Boolean

        Try
            If cEinst.isMysql Then
                Ret = DT_FromSQL_MySQL(DT, SQL, TableName, ConnTable)
            Else

                ' SQL is written with MySQL backticks and rewritten to Access brackets: a backtick
                ' followed by two spaces and F, or by a comma, becomes "]", then every remaining
                ' backtick becomes "[". Example: "SELECT `Nr`,`Bez`  FROM Artikel" becomes "SELECT
                ' [Nr],[Bez]  FROM Artikel". The closing replacements must run first, and a
                ' closing backtick followed by anything else is turned into "[".
                SQL = Replace(SQL, "`  F", "]  F")
                SQL = Replace(SQL, "`,", "],")
                SQL = Replace(SQL, "`", "[")

                Ret = DT_FromSQL_Access(DT, SQL, TableName, ConnTable)
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

    Public Function DT_FromSQL_MySQL(ByRef DT As DataTable, SQL As String, TableName As String, ConnTable As String) As Boolean
        Dim rIDENT As String = "Function modDB.DS_AddTableFromSQL " & SQL
        Dim Ret As Boolean

        Try
            Dim Conn = GetNewConnByTable_Mysql(ConnTable)
            If Not IsNothing(Conn) Then
                Using Conn
                    ' Fill opens the closed connection itself and closes it again, so no explicit
                    ' Open is needed here.
                    Dim daGroup As New MySqlDataAdapter(SQL, Conn)
                    Dim dsData As New DataSet("Dataset")
                    daGroup.Fill(dsData, TableName)
                    ' DT and the True result are set only after Fill returns; a failing Fill jumps
                    ' to the Catch, leaving DT unassigned and Ret False.
                    DT = dsData.Tables(TableName)
                    Ret = True
                End Using
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' Expects SQL already in Access bracket syntax, as DT_FromSQL produces.
    ''' </summary>
    Public Function DT_FromSQL_Access(ByRef DT As DataTable, SQL As String, TableName As String, ConnTable As String) As Boolean
        Dim rIDENT As String = "Function modDB.DS_AddTableFromSQL " & SQL
        Dim Ret As Boolean

        Try
            Dim Conn = GetNewConnByTable_Access(ConnTable)
            If Not IsNothing(Conn) Then
                Using Conn
                    Dim daGroup As New OleDbDataAdapter(SQL, Conn)
                    Dim dsData As New DataSet("Dataset")
                    daGroup.Fill(dsData, TableName)
                    DT = dsData.Tables(TableName)
                    Ret = True
                End Using
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", rIDENT, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Ret
    End Function

#End Region

#Region "Tabellenfelder"


    ''' <summary>
    ''' Reads the named column through c_int; any exception, such as an unknown column, is swallowed
    ''' without logging and yields 0.
    ''' </summary>
    Public Function col_int(dr As OleDbDataReader, sCol As String) As Integer
        Dim ret As Integer = 0
        Try
            ret = c_int(dr(sCol))
        Catch ex As Exception

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Any exception yields False, which cannot be told apart from a stored False.
    ''' </summary>
    Public Function col_bool(dr As OleDbDataReader, sCol As String) As Boolean
        Dim ret As Boolean = False
        Try
            ret = c_bool(dr(sCol))
        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' iLen greater than 0 truncates with Left, so "Schraube" with iLen 4 gives "Schr"; 0 or a
    ''' negative value keeps the whole string, and any exception yields "".
    ''' </summary>
    Public Function col_Str(dr As OleDbDataReader, sCol As String, Optional iLen As Integer = 0) As String
        Dim ret As String = ""
        Try
            ret = c_str(dr(sCol))
            If iLen > 0 Then ret = Left(ret, iLen)
        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Any exception yields 0.
    ''' </summary>
    Public Function col_dbl(dr As OleDbDataReader, sCol As String) As Double
        Dim ret As Double = 0
        Try
            ret = c_dbl(dr(sCol))
        Catch ex As Exception

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' On any exception ret stays at the default Date value, Date.MinValue, which callers can test
    ''' for.
    ''' </summary>
    Public Function col_date(dr As OleDbDataReader, sCol As String) As Date
        Dim ret As Date
        Try
            ret = c_Date(dr(sCol))
        Catch ex As Exception

        End Try
        Return ret
    End Function

#End Region


End Module
