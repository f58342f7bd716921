''' <summary>
''' Builds an in-memory DataTable named "AnlagenTypen" with the same key, attribute and measurement
''' column names as the SQLite table, all typed as strings. AddRow copies a Mob_AnlagenTypen
''' object's fields into it by index, so the counts here must not exceed the object's array bounds.
''' </summary>
Public Class Mob_AnlagenTypenDT

    Public Const AnlFldCount As Integer = 60
    Public Const MesswFldCount As Integer = 60

    ''' <summary>
    ''' True only when the constructor built the table. When False, dt may be Nothing, and AddRow
    ''' then fails with a logged exception and returns False.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property dt As DataTable

    Public Sub New()
        OK = False
        Try
            OK = Create_DataTable()
        Catch ex As Exception

        End Try
    End Sub
    Public Function Create_DataTable() As Boolean ' Types By Type
        Dim ProcName As String = "Function MobAnlagenTypenDT.Create "
        Dim success As Boolean = False
        Try
            dt = New DataTable("AnlagenTypen")
            dt.Columns.Add("AnlTypeBez", Type.GetType("System.String"))
            For i As Integer = 1 To AnlFldCount
                dt.Columns.Add("AnlFld" + Format(i, "00"), Type.GetType("System.String"))
            Next i
            For i As Integer = 1 To MesswFldCount
                dt.Columns.Add("MesswFld" + Format(i, "00"), Type.GetType("System.String"))
            Next i
            success = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function

    Public Function AddRow(ByVal mobAnlagenTypen As Mob_AnlagenTypen) As Boolean
        Dim ProcName As String = "Function MobAnlagenTypenDT.Add "
        Dim success As Boolean = False
        Try
            Dim row As DataRow = dt.NewRow
            row("AnlTypeBez") = mobAnlagenTypen.AnlTypeBez
            ' Reads indexes 1 to AnlFldCount from the object's array, so a count above the array's
            ' upper bound throws an index error, which is caught and logged.
            For i As Integer = 1 To AnlFldCount
                row("AnlFld" + Format(i, "00")) = mobAnlagenTypen.AnlFld(i)
            Next i
            For i As Integer = 1 To MesswFldCount
                row("MesswFld" + Format(i, "00")) = mobAnlagenTypen.MesswFld(i)
            Next i
            ' The row is attached only after every column is set, so a failure partway through
            ' leaves the table unchanged.
            dt.Rows.Add(row)
            success = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function

End Class
