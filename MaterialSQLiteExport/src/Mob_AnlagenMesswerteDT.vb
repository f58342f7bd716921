''' <summary>
''' Builds an in-memory DataTable with the same name and columns as the SQLite table and adds one
''' row per Mob_AnlagenMesswerte object. Because the table is named AnlagenMesswerte, a DataSet
''' holding it can be read back through Mob_AnlagenMesswerte.FillFromDataSet. The constructor
''' creates the table, and AddRow depends on that having succeeded.
''' </summary>
Public Class Mob_AnlagenMesswerteDT

    ''' <summary>
    ''' This constant is separate from Mob_AnlagenMesswerte.MesswCount, so both must stay at 60 for
    ''' columns and array slots to match.
    ''' </summary>
    Public Const MesswCount = 60

    Public Property OK As Boolean = False
    Public Property dt As DataTable

    Public Sub New()
        Try

            ' OK records whether the table was built; if it is False, dt may be Nothing and AddRow
            ' will fail.
            OK = Create_DataTable()

        Catch ex As Exception
        End Try
    End Sub
    Public Function Create_DataTable() As Boolean
        Dim Log As String = "Function MobAnlagenMesswerteDT.Create "
        Dim success As Boolean = False
        Try
            dt = New DataTable("AnlagenMesswerte")


            dt.Columns.Add("MesswGUID", Type.GetType("System.String"))
            dt.Columns.Add("MesswAnlGUID", Type.GetType("System.String"))
            ' This is the only column typed as DateTime, matching the Date property MesswDatum.
            dt.Columns.Add("MesswDatum", Type.GetType("System.DateTime"))
            dt.Columns.Add("MesswBemerkung", Type.GetType("System.String"))
            dt.Columns.Add("MesswKurzBemerkung", Type.GetType("System.String"))
            dt.Columns.Add("MesswMitarbeiterNr", Type.GetType("System.String"))

            For i = 1 To MesswCount
                dt.Columns.Add("Messw" & Format(i, "00"), Type.GetType("System.String"))
            Next

            success = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function
    ''' <summary>
    ''' Copies field by field and adds the row to dt in one step. If dt is Nothing or a column name
    ''' does not match, the exception is logged and False is returned without adding a row.
    ''' </summary>
    Public Function AddRow(mobAnlagenMesswerte As Mob_AnlagenMesswerte) As Boolean
        Dim Log As String = "Function MobAnlagenMesswerteDT.Add "
        Dim success As Boolean = False
        Try

            Dim r = dt.NewRow

            r("MesswGUID") = mobAnlagenMesswerte.MesswGUID
            r("MesswAnlGUID") = mobAnlagenMesswerte.MesswAnlGUID
            r("MesswDatum") = mobAnlagenMesswerte.MesswDatum
            r("MesswBemerkung") = mobAnlagenMesswerte.MesswBemerkung
            r("MesswKurzBemerkung") = mobAnlagenMesswerte.MesswKurzBemerkung
            r("MesswMitarbeiterNr") = mobAnlagenMesswerte.MesswMitarbeiterNr

            For i = 1 To MesswCount
                ' Reads Messw(1) to Messw(60) into Messw01 to Messw60, skipping slot 0 of the
                ' source array.
                r("Messw" & Format(i, "00")) = mobAnlagenMesswerte.Messw(i)
            Next
            dt.Rows.Add(r)
            success = True

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function
End Class
