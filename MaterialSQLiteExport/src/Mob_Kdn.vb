Imports System.Data.SQLite

''' <summary>
''' One customer of the Kdn table in the exported SQLite file.
''' </summary>
Public Class Mob_Kdn
    ''' <summary>
    ''' KdnNr is the TEXT PRIMARY KEY in sqlCreate. A second insert with the same KdnNr therefore
    ''' fails, and insertSQLite returns False for it.
    ''' </summary>
    Public Property KdnNr As String = ""
    Public Property KdnSuchbegriff As String = ""
    Public Property KdnAnrede As String = ""
    Public Property KdnName1 As String = ""
    Public Property KdnName2 As String = ""
    Public Property KdnName3 As String = ""
    Public Property KdnStrasse As String = ""
    Public Property KdnPLZ As String = ""
    Public Property KdnOrt As String = ""
    Public Property KdnTel1 As String = ""
    Public Property KdnTel2 As String = ""
    Public Property KdnTel3 As String = ""
    Public Property KdnMail As String = ""
    Public Property KdnAnsprechpartner As String = ""
    Public Property KdnBemerkungen As String = ""
    Public Property KdnHinweis As String = ""

    ''' <summary>
    ''' There is no IF NOT EXISTS, so running createSQLite against a file that already holds Kdn
    ''' fails and returns False. The column order matches the INSERT below and the columns of
    ''' Mob_KdnDT.
    ''' </summary>
    Public Const sqlCreate As String = "CREATE TABLE Kdn (KdnNr TEXT PRIMARY KEY, KdnSuchbegriff TEXT, KdnAnrede TEXT, KdnName1 TEXT, KdnName2 TEXT, KdnName3 TEXT, KdnStrasse TEXT, KdnPLZ TEXT, KdnOrt TEXT, KdnTel1 TEXT, KdnTel2 TEXT, KdnTel3 TEXT, KdnMail TEXT, KdnAnsprechpartner TEXT, KdnBemerkungen TEXT, KdnHinweis TEXT)"

    ''' <summary>
    ''' Writes this object as one row. The connection must be closed on entry: it is opened and
    ''' closed around the single statement, because Open on an already open connection throws. That
    ''' failure lands in the inner catch, which then closes the caller's connection. Exporting N
    ''' customers therefore costs N open/close cycles.
    ''' </summary>
    Public Function insertSQLite(connSQLite As SQLiteConnection) As Boolean
        Dim Log = "Function Mob_Kdn.insertSQLite "
        Dim success As Boolean = False
        Try
            Dim sqlCommand As String = "INSERT INTO Kdn (KdnNr, KdnSuchbegriff, KdnAnrede, KdnName1, KdnName2, KdnName3, KdnStrasse, KdnPLZ, KdnOrt, KdnTel1, KdnTel2, KdnTel3, KdnMail, KdnAnsprechpartner, KdnBemerkungen, KdnHinweis) VALUES (@KdnNr, @KdnSuchbegriff, @KdnAnrede, @KdnName1, @KdnName2, @KdnName3, @KdnStrasse, @KdnPLZ, @KdnOrt, @KdnTel1, @KdnTel2, @KdnTel3, @KdnMail, @KdnAnsprechpartner, @KdnBemerkungen, @KdnHinweis)"
            Using cmd As New SQLiteCommand(sqlCommand, connSQLite)
                ' Every property defaults to "", so a field that was never set is stored as an
                ' empty string rather than NULL.
                cmd.Parameters.AddWithValue("@KdnNr", KdnNr)
                cmd.Parameters.AddWithValue("@KdnSuchbegriff", KdnSuchbegriff)
                cmd.Parameters.AddWithValue("@KdnAnrede", KdnAnrede)
                cmd.Parameters.AddWithValue("@KdnName1", KdnName1)
                cmd.Parameters.AddWithValue("@KdnName2", KdnName2)
                cmd.Parameters.AddWithValue("@KdnName3", KdnName3)
                cmd.Parameters.AddWithValue("@KdnStrasse", KdnStrasse)
                cmd.Parameters.AddWithValue("@KdnPLZ", KdnPLZ)
                cmd.Parameters.AddWithValue("@KdnOrt", KdnOrt)
                cmd.Parameters.AddWithValue("@KdnTel1", KdnTel1)
                cmd.Parameters.AddWithValue("@KdnTel2", KdnTel2)
                cmd.Parameters.AddWithValue("@KdnTel3", KdnTel3)
                cmd.Parameters.AddWithValue("@KdnMail", KdnMail)
                cmd.Parameters.AddWithValue("@KdnAnsprechpartner", KdnAnsprechpartner)
                cmd.Parameters.AddWithValue("@KdnBemerkungen", KdnBemerkungen)
                cmd.Parameters.AddWithValue("@KdnHinweis", KdnHinweis)

                Try
                    connSQLite.Open()
                    ' ExecuteScalar runs the INSERT, and its result is discarded. Success means
                    ' only that no exception occurred.
                    cmd.ExecuteScalar()
                    connSQLite.Close()
                    success = True
                Catch ex As Exception
                    ' Closing here on failure lets the next row's Open on the same shared
                    ' connection succeed.
                    If connSQLite.State <> Data.ConnectionState.Closed Then connSQLite.Close()
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                End Try
            End Using
        Catch ex As Exception
            ' The outer catch covers failures while building the command. It writes the same entry
            ' to both logs that the inner catch uses.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Must succeed once on a new file before any insertSQLite call. It uses the same open,
    ''' execute, close cycle and has the same requirement that the connection start closed.
    ''' </summary>
    Public Function createSQLite(connSQLite As SQLiteConnection) As Boolean
        Dim Log = "Function Mob_Kdn.createSQLite "
        Dim success As Boolean = False
        Try
            Using cmd As New SQLiteCommand(sqlCreate, connSQLite)
                Try
                    connSQLite.Open()
                    cmd.ExecuteScalar()
                    connSQLite.Close()
                    success = True
                Catch ex As Exception
                    If connSQLite.State <> Data.ConnectionState.Closed Then connSQLite.Close()
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                End Try
            End Using
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return success
    End Function

End Class
