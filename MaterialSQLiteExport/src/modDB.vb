' Helpers for reading data from MySQL and for opening an SQLite connection built from the cEinst
' settings. The connection factories only construct connection objects and never open them, so
' callers open them and dispose them inside Using blocks. The lookup functions build SELECT text
' from the caller's table, field and filter fragments, read at most the first row, and fall back
' to "" or 0. Overloads that take no database name resolve it through GetDBByTable. Failures in
' the connection, lookup and DataSet functions are sent to both WriteErrorLog and cWSLog.WriteLog
' and turned into a default return value, while the col_* readers and DT_HasRows discard errors
' silently.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Data.SQLite

Partial Module modDB

#Region "Connection Function"

    ''' <summary>
    ''' Both outputs are ByRef. On success the command is already bound to the new, unopened
    ''' connection. On failure the function returns False, and either reference may still be
    ''' Nothing, so callers must test the return value before using them.
    ''' </summary>
    Public Function GetNewConnCMD(ByRef retConn As MySqlConnection, ByRef retCmd As MySqlCommand, sDatabase As String, sSQL As String) As Boolean
        Dim bRet As Boolean = False
        Try
            ' The connection string comes only from cEinst for the given database name. Nothing
            ' here validates that name.
            Dim sConnStr As String = cEinst.GetConnStr(sDatabase)
            retConn = New MySqlConnection(sConnStr)
            retCmd = New MySqlCommand(sSQL, retConn)
            bRet = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", "Function Open_Conn_CMD", "", 1, ex.Message, ex.StackTrace)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Returns a closed connection, or Nothing if building it throws. Callers check for Nothing
    ''' before opening, as the Table_* functions do.
    ''' </summary>
    Public Function GetNewConnection(ByVal database As String) As MySqlConnection
        Dim sMethod As String = "Function modDB.GetNewConnection " & database
        Dim retVal As MySqlConnection = Nothing
        Try
            Dim sConnStr As String = cEinst.GetConnStr(database)
            retVal = New MySqlConnection(sConnStr)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Same as GetNewConnection, but the database is resolved from the table name. An unmapped
    ''' table therefore reaches GetConnStr with an empty database name.
    ''' </summary>
    Public Function GetNewConnByTable(ByVal table As String) As MySqlConnection
        Dim sMethod As String = "Function modDB.GetNewConnByTable " & table
        Dim retVal As MySqlConnection = Nothing
        Try
            Dim conn_db As String = GetDBByTable(table)
            Dim sConnStr As String = cEinst.GetConnStr(conn_db)
            retVal = New MySqlConnection(sConnStr)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retVal
    End Function

    Public Function GetSQLiteConn() As SQLiteConnection
        Dim sMethod As String = "Function modDB.GetSQLiteConn "
        Dim retVal As SQLiteConnection = Nothing
        Try
            ' The SQLite file path is taken unchanged from cEinst.ExpSQLiteDB and wrapped in a
            ' minimal "Data Source=...;" connection string.
            Dim sConnStr As String = "Data Source=" & cEinst.ExpSQLiteDB & ";"
            retVal = New SQLiteConnection(sConnStr)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retVal
    End Function

#End Region

#Region "Table Functions"

    ''' <summary>
    ''' Same result as the four-argument Table_GetValue, but it gets the connection and the command
    ''' together through GetNewConnCMD. The command is skipped entirely when that call returns
    ''' False.
    ''' </summary>
    Public Function Table_GetValue2(Table As String, Field As String, Filter As String, database As String) As String
        Dim sMethod As String = "Function modDB.Table_GetValue " & Table & " " & Field & " " & Filter
        Dim retValue As String = ""
        Try
            Dim sConn As MySqlConnection = Nothing
            Dim sCmd As MySqlCommand = Nothing
            Dim sSQL As String = "SELECT " & Field & " FROM " & Table & " WHERE " & Filter
            If GetNewConnCMD(sConn, sCmd, database, sSQL) Then
                ' Both objects came back from GetNewConnCMD. The Using blocks take them over so
                ' they are disposed even when the query throws.
                Using sConnection As MySqlConnection = sConn
                    Using sCommand As MySqlCommand = sCmd
                        Try
                            sConnection.Open()
                            Dim rsCmd As MySqlDataReader = sCommand.ExecuteReader()
                            While rsCmd.Read() = True
                                ' A field passed as `Name` is selected with its backticks, but the
                                ' reader column is named Name. The quotes are stripped before the
                                ' lookup by name.
                                Field = Field.Replace("`", "")
                                retValue = c_str(rsCmd(Field).ToString())
                                ' Only the first row counts. If the filter matches no rows, the
                                ' loop never runs and "" is returned.
                                Exit While
                            End While
                            sConnection.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retValue
    End Function

    ''' <summary>
    ''' Returns the value of Field in the first row that matches Filter, converted through c_str.
    ''' Connection failures, query failures and an empty result all return "".
    ''' </summary>
    Public Function Table_GetValue(Table As String, Field As String, Filter As String, database As String) As String
        Dim sMethod As String = "Function modDB.Table_GetValue " & Table & " " & Field & " " & Filter
        Dim retValue As String = ""
        Try
            Dim sConnection As MySqlConnection = GetNewConnection(database)
            If Not IsNothing(sConnection) Then
                Using (sConnection)
                    ' Filter is inserted after WHERE as raw SQL, so it must be a complete
                    ' condition. For example, Table "Artikel", Field "Nr" and Filter "ID=5" give
                    ' SELECT Nr FROM Artikel WHERE ID=5.
                    Dim sSQL As String = "SELECT " & Field & " FROM " & Table & " WHERE " & Filter
                    Using sCommand As MySqlCommand = New MySqlCommand(sSQL, sConnection)
                        Try
                            sConnection.Open()
                            Dim rsCmd As MySqlDataReader = sCommand.ExecuteReader()
                            While rsCmd.Read() = True
                                Field = Field.Replace("`", "")
                                retValue = c_str(rsCmd(Field).ToString())
                                Exit While
                            End While
                            ' On the error path this Close is skipped. The surrounding Using still
                            ' disposes the connection.
                            sConnection.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retValue
    End Function
    ''' <summary>
    ''' Resolves the database from the table name, then delegates. For a table GetDBByTable does not
    ''' know, the inner call runs against an empty database name and normally ends with "".
    ''' </summary>
    Public Function Table_GetValue(Table As String, Field As String, Filter As String) As String
        Dim sMethod As String = "Function modDB.Table_GetValue " & Table & " " & Field & " " & Filter
        Dim retValue As String = ""
        Try
            Dim database As String = GetDBByTable(Table)
            retValue = Table_GetValue(Table, Field, Filter, database)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retValue
    End Function

    ''' <summary>
    ''' Returns the number of rows that match Filter. A return of 0 is ambiguous: it can mean no
    ''' matching rows, a failed connection, or a failed query, because every one of these paths
    ''' leaves retValue at 0.
    ''' </summary>
    Public Function Table_GetCount(Table As String, Filter As String, database As String) As Long
        Dim sMethod As String = "Function modDB.Table_GetCount " & Table & ", " & Filter & ", " & database
        Dim retValue As Long = 0
        Try
            Dim sConnection As MySqlConnection = GetNewConnection(database)
            If Not IsNothing(sConnection) Then
                Using (sConnection)
                    ' The count is aliased as Ergebnis so the reader can fetch it by that name
                    ' below. An empty Filter would leave a bare WHERE, so callers need to pass a
                    ' condition such as "1=1".
                    Dim sSQL As String = "SELECT Count(*) as Ergebnis FROM " & Table & " WHERE " & Filter
                    Using sCommand As MySqlCommand = New MySqlCommand(sSQL, sConnection)
                        Try
                            sConnection.Open()
                            Dim rsCmd As MySqlDataReader = sCommand.ExecuteReader()
                            While rsCmd.Read() = True
                                ' COUNT(*) always yields exactly one row. The value is converted
                                ' through its string form with c_lng.
                                retValue = c_lng(rsCmd("Ergebnis").ToString())
                                Exit While
                            End While
                            sConnection.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retValue
    End Function
    ''' <summary>
    ''' Resolves the database through GetDBByTable, then delegates to the three-argument overload.
    ''' </summary>
    Public Function Table_GetCount(Table As String, Filter As String) As Long
        Dim sMethod As String = "Function modDB.Table_GetCount " & Table & " " & Filter
        Dim retValue As Long = 0
        Try
            Dim database As String = GetDBByTable(Table)
            retValue = Table_GetCount(Table, Filter, database)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retValue
    End Function

#End Region

#Region "Database Functions"
    ''' <summary>
    ''' Maps each known table name to one of three database names held in cEinst. Matching is exact
    ''' and case-sensitive: "artikel" matches no Case, so it returns "".
    ''' </summary>
    Public Function GetDBByTable(sTable) As String
        Dim sMethod As String = "Function modDB.GetDBByTable " & sTable
        Dim retValue As String = ""
        Try
            Select Case sTable
                Case "Kdn", "KdnObj", "Lf", "MitarbMobilAndroid", "MitarbBuero", "Mitarb", "KalenderTermine", "Anlagen", "AnlagenMesswerte", "AnlagenTypen"
                    retValue = cEinst.MySQL_DB_Adressen
                Case "zME", "Artikel"
                    retValue = cEinst.MySQL_DB_Material
                Case "ArtikelDimtexte", "ArtikelLangtexte"
                    retValue = cEinst.MySQL_DB_Set
            End Select
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return retValue
    End Function
#End Region

#Region "DataSet / DataTable Functions"

    ''' <summary>
    ''' Fills DS with the result of SQL under TableName, using the database that owns ConnTable.
    ''' Returns True only when Fill finishes. Because bRet is never set before Fill, any failure
    ''' leaves it at its default of False.
    ''' </summary>
    Public Function DS_AddTableFromSQL(ByRef DS As DataSet, SQL As String, TableName As String, ConnTable As String) As Boolean
        Dim sMethod As String = "Function modDB.DS_AddTableFromSQL " & SQL
        Dim bRet As Boolean
        Try
            Dim sConnection As MySqlConnection = GetNewConnByTable(ConnTable)
            If Not IsNothing(sConnection) Then
                Using (sConnection)
                    ' The connection is not opened here. The data adapter opens and closes a
                    ' closed connection by itself around Fill.
                    Dim adapter As New MySqlDataAdapter(SQL, sConnection)
                    adapter.Fill(DS, TableName)
                    bRet = True
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sMethod, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' The col_* DataRow overloads read a column through the matching c_* converter. Any exception,
    ''' such as an unknown column name, is discarded, and the type's default is returned: 0, False
    ''' or "".
    ''' </summary>
    Public Function col_int(row As DataRow, sCol As String) As Integer
        Dim retVal As Integer = 0
        Try
            retVal = c_int(row(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_lng(row As DataRow, sCol As String) As Long
        Dim retVal As Long = 0
        Try
            retVal = c_lng(row(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_bool(row As DataRow, sCol As String) As Boolean
        Dim retVal As Boolean = False
        Try
            retVal = c_bool(row(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_Str(row As DataRow, sCol As String) As String
        Dim retVal As String = ""
        Try
            retVal = c_str(row(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_dbl(row As DataRow, sCol As String) As Double
        Dim retVal As Double = 0
        Try
            retVal = c_dbl(row(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' On failure this returns the default Date value, which callers cannot tell apart from a
    ''' stored value of that date.
    ''' </summary>
    Public Function col_date(row As DataRow, sCol As String) As Date
        Dim retVal As Date
        Try
            retVal = c_date(row(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' These are the same column readers as above, but for a live MySqlDataReader. The reader must
    ''' already be positioned on a row by Read, otherwise the lookup throws and the default is
    ''' returned.
    ''' </summary>
    Public Function col_int(dr As MySqlDataReader, sCol As String) As Integer
        Dim retVal As Integer = 0
        Try
            retVal = c_int(dr(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_lng(dr As MySqlDataReader, sCol As String) As Long
        Dim retVal As Long = 0
        Try
            retVal = c_lng(dr(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_bool(dr As MySqlDataReader, sCol As String) As Boolean
        Dim retVal As Boolean = False
        Try
            retVal = c_bool(dr(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' When iLen is positive, the text is cut to at most iLen characters: "ABCDEFG" with iLen 3
    ''' gives "ABC". With 0 or a negative value the full string is kept.
    ''' </summary>
    Public Function col_Str(dr As MySqlDataReader, sCol As String, Optional iLen As Integer = 0) As String
        Dim retVal As String = ""
        Try
            retVal = c_str(dr(sCol))
            If iLen > 0 Then retVal = Left(retVal, iLen)
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_dbl(dr As MySqlDataReader, sCol As String) As Double
        Dim retVal As Double = 0
        Try
            retVal = c_dbl(dr(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    Public Function col_date(dr As MySqlDataReader, sCol As String) As Date
        Dim retVal As Date
        Try
            retVal = c_date(dr(sCol))
        Catch ex As Exception

        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns False both for Nothing and for an empty table, so callers can test a filled table
    ''' with a single call.
    ''' </summary>
    Public Function DT_HasRows(ByRef dt As DataTable) As Boolean
        Dim retValue As Boolean = False
        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then retValue = True
            End If
        Catch ex As Exception
        End Try
        Return retValue
    End Function

#End Region

End Module
