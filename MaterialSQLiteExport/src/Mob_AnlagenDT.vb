' Builds an in-memory DataTable named Anlagen whose columns mirror the layout in Mob_Anlagen, and
' appends rows copied from Mob_Anlagen objects. Placed in a DataSet, the table can be read back
' through Mob_Anlagen's DataSet constructor or FillFromDataSet.
Imports System.Data.SQLite

Public Class Mob_AnlagenDT
    ''' <summary>
    ''' Must agree with Mob_Anlagen.AnlCount, since AddRow reads Anl(1) to Anl(AnlCount) from that
    ''' object's array.
    ''' </summary>
    Public Const AnlCount = 60
    Property OK As Boolean = False
    Property dt As DataTable

    Public Sub New()
        Try
            ' Records whether the table was built; if dt was never created, AddRow logs and
            ' returns False.
            OK = Create_DataTable()
        Catch ex As Exception

        End Try
    End Sub
    Public Function Create_DataTable() As Boolean
        Dim prog_Name As String = "Function MobAnlagenDT.Create "
        ' This local hides the OK property, so the property is set only by the constructor's
        ' assignment of the return value.
        Dim OK As Boolean = False
        Try
            dt = New DataTable("Anlagen")
            dt.Columns.Add("AnlGUID", Type.GetType("System.String"))
            dt.Columns.Add("AnlKdnNr", Type.GetType("System.String"))
            dt.Columns.Add("AnlObjekt", Type.GetType("System.String"))
            dt.Columns.Add("AnlTypeBez", Type.GetType("System.String"))
            dt.Columns.Add("AnlHinweis", Type.GetType("System.String"))
            dt.Columns.Add("AnlSpezielles", Type.GetType("System.String"))
            ' Only this column is typed DateTime here, while the matching SQLite column is TEXT.
            dt.Columns.Add("AnlLetzteWartung", Type.GetType("System.DateTime"))

            For j = 1 To AnlCount
                dt.Columns.Add("Anl" & Format(j, "00"), Type.GetType("System.String"))
            Next

            OK = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", prog_Name, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return OK
    End Function
    Public Function AddRow(ByVal mobAnlagen As Mob_Anlagen) As Boolean
        Dim prog_Name As String = "Function MobAnlagenDT.Add "
        Dim OK As Boolean = False
        Try
            ' NewRow creates a detached row, so if any assignment below throws, nothing is added
            ' to dt.
            Dim row As DataRow = dt.NewRow
            row("AnlGUID") = mobAnlagen.AnlGUID
            row("AnlKdnNr") = mobAnlagen.AnlKdnNr
            row("AnlObjekt") = mobAnlagen.AnlObjekt
            row("AnlTypeBez") = mobAnlagen.AnlTypeBez
            row("AnlHinweis") = mobAnlagen.AnlHinweis
            row("AnlSpezielles") = mobAnlagen.AnlSpezielles
            row("AnlLetzteWartung") = mobAnlagen.AnlLetzteWartung

            For j = 1 To AnlCount
                row("Anl" & Format(j, "00")) = mobAnlagen.Anl(j)
            Next
            dt.Rows.Add(row)
            OK = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", prog_Name, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return OK
    End Function
End Class
