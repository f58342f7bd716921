Imports System.Data.SQLite

''' <summary>
''' One site of the KdnObj table in the exported SQLite file, linked to its customer by ObjKdnNr.
''' </summary>
Public Class Mob_KdnObj
    ''' <summary>
    ''' ObjKdnNr is only a TEXT column. sqlCreate declares no key or foreign key, so SQLite accepts
    ''' duplicate sites and sites whose customer is absent from Kdn.
    ''' </summary>
    Public Property ObjKdnNr As String = ""
    Public Property Objekt As String = ""
    Public Property ObjSuchbegriff As String = ""
    Public Property ObjAnrede As String = ""
    Public Property ObjName1 As String = ""
    Public Property ObjName2 As String = ""
    Public Property ObjName3 As String = ""
    Public Property ObjStrasse As String = ""
    Public Property ObjPLZ As String = ""
    Public Property ObjOrt As String = ""
    Public Property ObjAnsprechpartner As String = ""
    Public Property ObjTel1 As String = ""
    Public Property ObjTel2 As String = ""
    Public Property ObjTel3 As String = ""
    Public Property ObjMail As String = ""
    Public Property ObjBemerkungen As String = ""
    Public Property ObjHinweis As String = ""
    ''' <summary>
    ''' The coordinates are stored as TEXT, exactly as the strings are set, with no numeric
    ''' conversion.
    ''' </summary>
    Public Property ObjBreitengrad As String = ""
    Public Property ObjLaengengrad As String = ""

    ''' <summary>
    ''' Has 19 columns and, as in Mob_Kdn, no IF NOT EXISTS, so a second createSQLite on the same
    ''' file returns False. The column order must stay in step with the INSERT column list and the
    ''' parameters below.
    ''' </summary>
    Public Const sqlCreate As String = "CREATE TABLE KdnObj (ObjKdnNr TEXT, Objekt TEXT, ObjSuchbegriff TEXT, ObjAnrede TEXT, ObjName1 TEXT, ObjName2 TEXT, ObjName3 TEXT, ObjStrasse TEXT, ObjPLZ TEXT, ObjOrt TEXT, ObjAnsprechpartner TEXT, ObjTel1 TEXT, ObjTel2 TEXT, ObjTel3 TEXT, ObjMail TEXT, ObjBemerkungen TEXT, ObjHinweis TEXT, ObjBreitengrad TEXT, ObjLaengengrad TEXT)"

    ''' <summary>
    ''' Writes this site as one row using the same pattern as Mob_Kdn.insertSQLite. The connection
    ''' must arrive closed, and it is opened and closed around this single statement. Because there
    ''' is no primary key, repeated calls with the same object add identical rows instead of
    ''' failing.
    ''' </summary>
    Public Function insertSQLite(connSQLite As SQLiteConnection) As Boolean
        Dim Log = "Function Mob_KdnObj.insertSQLite "
        Dim success As Boolean = False
        Try
            ' Each @name must match a parameter added below. A placeholder without a parameter
            ' would fail the statement and return False.
            Dim sqlCommand As String = "INSERT INTO KdnObj (ObjKdnNr, Objekt, ObjSuchbegriff, ObjAnrede, ObjName1, ObjName2, ObjName3, ObjStrasse, ObjPLZ, ObjOrt, ObjAnsprechpartner, ObjTel1, ObjTel2, ObjTel3, ObjMail, ObjBemerkungen, ObjHinweis, ObjBreitengrad, ObjLaengengrad) VALUES (@ObjKdnNr, @Objekt, @ObjSuchbegriff, @ObjAnrede, @ObjName1, @ObjName2, @ObjName3, @ObjStrasse, @ObjPLZ, @ObjOrt, @ObjAnsprechpartner, @ObjTel1, @ObjTel2, @ObjTel3, @ObjMail, @ObjBemerkungen, @ObjHinweis, @ObjBreitengrad, @ObjLaengengrad)"
            Using cmd As New SQLiteCommand(sqlCommand, connSQLite)
                ' Unset properties default to "", so empty fields are stored as empty strings
                ' rather than NULL.
                cmd.Parameters.AddWithValue("@ObjKdnNr", ObjKdnNr)
                cmd.Parameters.AddWithValue("@Objekt", Objekt)
                cmd.Parameters.AddWithValue("@ObjSuchbegriff", ObjSuchbegriff)
                cmd.Parameters.AddWithValue("@ObjAnrede", ObjAnrede)
                cmd.Parameters.AddWithValue("@ObjName1", ObjName1)
                cmd.Parameters.AddWithValue("@ObjName2", ObjName2)
                cmd.Parameters.AddWithValue("@ObjName3", ObjName3)
                cmd.Parameters.AddWithValue("@ObjStrasse", ObjStrasse)
                cmd.Parameters.AddWithValue("@ObjPLZ", ObjPLZ)
                cmd.Parameters.AddWithValue("@ObjOrt", ObjOrt)
                cmd.Parameters.AddWithValue("@ObjAnsprechpartner", ObjAnsprechpartner)
                cmd.Parameters.AddWithValue("@ObjTel1", ObjTel1)
                cmd.Parameters.AddWithValue("@ObjTel2", ObjTel2)
                cmd.Parameters.AddWithValue("@ObjTel3", ObjTel3)
                cmd.Parameters.AddWithValue("@ObjMail", ObjMail)
                cmd.Parameters.AddWithValue("@ObjBemerkungen", ObjBemerkungen)
                cmd.Parameters.AddWithValue("@ObjHinweis", ObjHinweis)
                cmd.Parameters.AddWithValue("@ObjBreitengrad", ObjBreitengrad)
                cmd.Parameters.AddWithValue("@ObjLaengengrad", ObjLaengengrad)

                ' The Open, ExecuteScalar and Close steps share one try block, so a failure at any
                ' step reaches the catch below, which closes the connection again.
                Try
                    connSQLite.Open()
                    cmd.ExecuteScalar()
                    connSQLite.Close()
                    success = True
                Catch ex As Exception
                    ' The connection is closed on failure so that later inserts on the same
                    ' connection can open it again.
                    If connSQLite.State <> Data.ConnectionState.Closed Then connSQLite.Close()
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                End Try
            End Using
        Catch ex As Exception
            ' Catches failures that happen before the command runs and logs them to both logs,
            ' like the inner catch does.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Creates KdnObj and must run once before any insertSQLite call on a new file. It returns
    ''' False if the table already exists or the connection was open on entry.
    ''' </summary>
    Public Function createSQLite(connSQLite As SQLiteConnection) As Boolean
        Dim Log = "Function Mob_KdnObj.createSQLite "
        Dim success As Boolean = False
        Try
            ' The command is disposed by Using, while the connection belongs to the caller and is
            ' only opened and closed here.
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
