''' <summary>
''' In-memory table with the same columns as the SQLite Kdn table.
''' </summary>
Public Class Mob_KdnDT
    ''' <summary>
    ''' Holds the Create_DataTable result captured by the constructor. Check it before using dt,
    ''' because dt stays Nothing if the table could not be built.
    ''' </summary>
    Property OK As Boolean = False
    Property dt As DataTable

    ''' <summary>
    ''' The empty catch means the constructor never throws. Create_DataTable logs its own errors, so
    ''' OK = False is the only sign of failure.
    ''' </summary>
    Public Sub New()
        Try
            OK = Create_DataTable()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Replaces dt with a new, empty table named Kdn that has 16 string columns in sqlCreate's
    ''' order, so calling it again drops any rows already held. The local OK shadows the property,
    ''' so only the constructor's call updates the OK property.
    ''' </summary>
    Public Function Create_DataTable() As Boolean
        Dim prog_Name As String = "Function MobKdnDT.Create "
        Dim OK As Boolean = False
        Try
            dt = New DataTable("Kdn")
            ' No primary key or constraint is set, so unlike the SQLite table, duplicate KdnNr
            ' values are accepted here.
            dt.Columns.Add("KdnNr", Type.GetType("System.String"))
            dt.Columns.Add("KdnSuchbegriff", Type.GetType("System.String"))
            dt.Columns.Add("KdnAnrede", Type.GetType("System.String"))
            dt.Columns.Add("KdnName1", Type.GetType("System.String"))
            dt.Columns.Add("KdnName2", Type.GetType("System.String"))
            dt.Columns.Add("KdnName3", Type.GetType("System.String"))
            dt.Columns.Add("KdnStrasse", Type.GetType("System.String"))
            dt.Columns.Add("KdnPLZ", Type.GetType("System.String"))
            dt.Columns.Add("KdnOrt", Type.GetType("System.String"))
            dt.Columns.Add("KdnTel1", Type.GetType("System.String"))
            dt.Columns.Add("KdnTel2", Type.GetType("System.String"))
            dt.Columns.Add("KdnTel3", Type.GetType("System.String"))
            dt.Columns.Add("KdnMail", Type.GetType("System.String"))
            dt.Columns.Add("KdnAnsprechpartner", Type.GetType("System.String"))
            dt.Columns.Add("KdnBemerkungen", Type.GetType("System.String"))
            dt.Columns.Add("KdnHinweis", Type.GetType("System.String"))
            OK = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", prog_Name, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return OK
    End Function
End Class
