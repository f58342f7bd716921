''' <summary>
''' The settings of the export, read from Einst.ini beside the program (section [Einst], one key per
''' property).
''' </summary>
Public Class Einst
    Public Property Server As String = ""
    Public Property Port As String = ""
    Public Property User As String = ""
    Public Property PW As String = ""
    Public Property MySQL_DB_Material As String = ""
    Public Property MySQL_DB_Adressen As String = ""
    Public Property MySQL_DB_Set As String = ""
    Public Property MySQL_DB_Daten As String = ""
    Public Property isMysql As Boolean = False
    Public Property PathDatenMDB As String = ""
    Public Property ExpMDBPath As String = ""
    Public Property ExpMatMDBPath As String = ""
    Public Property ExpSQLiteDB As String = ""
    Public Property ExpSQLiteZip As String = ""
    Public Property ExpFilter As String = ""
    Public Property ExpArtikelAbw As String = ""
    Public Property WS_URL As String = ""
    Public Property WS_User As String = ""
    Public Property WS_PW As String = ""
    Public Property bOK As Boolean = False

    ''' <summary>
    ''' True when Einst.ini was found and read.
    ''' </summary>
    Public Function Read_All() As Boolean
        ' bOK is cleared first so a failed or repeated call returns False even after an earlier
        ' success. The other properties keep whatever values they already had.
        bOK = False
        Try
            Dim sFile As String = IO.Path.Combine(ApplicationPath(), "Einst.ini")
            ' When the file is missing, the method returns False, leaves every property as it was
            ' and writes nothing to the error log.
            If IO.File.Exists(sFile) Then
                Dim Ini As New IniFile(sFile)
                Server = Ini.ReadValue("Einst", "Server")
                Port = Ini.ReadValue("Einst", "Port")
                User = Ini.ReadValue("Einst", "User")
                PW = Ini.ReadValue("Einst", "PW")
                MySQL_DB_Material = Ini.ReadValue("Einst", "MySQL_DB_Material")
                MySQL_DB_Adressen = Ini.ReadValue("Einst", "MySQL_DB_Adressen")
                MySQL_DB_Set = Ini.ReadValue("Einst", "MySQL_DB_Set")
                MySQL_DB_Daten = Ini.ReadValue("Einst", "MySQL_DB_Daten")
                ' isMysql is the only setting that is not a string. Its ini text goes through
                ' c_bool, while all other keys are stored exactly as read.
                isMysql = c_bool(Ini.ReadValue("Einst", "isMysql"))
                PathDatenMDB = Ini.ReadValue("Einst", "PathDatenMDB")
                ExpMDBPath = Ini.ReadValue("Einst", "ExpMDBPath")
                ExpMatMDBPath = Ini.ReadValue("Einst", "ExpMatMDBPath")
                ExpSQLiteDB = Ini.ReadValue("Einst", "ExpSQLiteDB")
                ExpSQLiteZip = Ini.ReadValue("Einst", "ExpSQLiteZip")
                ExpFilter = Ini.ReadValue("Einst", "ExpFilter")
                ExpArtikelAbw = Ini.ReadValue("Einst", "ExpArtikelAbw")
                WS_URL = Ini.ReadValue("Einst", "WS_URL")
                WS_User = Ini.ReadValue("Einst", "WS_User")
                WS_PW = Ini.ReadValue("Einst", "WS_PW")
                ' bOK is set only after every key has been read. If an exception occurs partway,
                ' the keys read so far are already overwritten but the method still returns False.
                bOK = True
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed, so the caller learns of a failure only through
            ' the False return value.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Builds the connection string by plain concatenation from the values Read_All loaded. Before
    ''' Read_All succeeds, every part except database is empty. For example, with Server "db1" and
    ''' Port "3306", GetConnStr("x") returns "server=db1;user=…;pwd=…;database=x;port=3306;".
    ''' </summary>
    Public Function GetConnStr(ByVal database As String) As String
        Return "server=" & Server & ";user=" & User & ";pwd=" & PW & ";database=" & database & ";port=" & Port & ";"
    End Function
End Class
