Imports MySql.Data.MySqlClient


Public Class Tab_AnlagenMesswerteList

    ''' <summary>
    ''' Reflects only the most recent Fill call. Fill_U called directly does not change it.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property items As New List(Of Tab_AnlagenMesswerte)

    ''' <summary>
    ''' Queries as soon as the object is constructed. Errors are logged, so check OK rather than
    ''' expecting an exception.
    ''' </summary>
    Sub New(ByVal sFilter As String)
        'MyBase.New()

        Dim Act As String = "Sub Tab_AnlagenMesswerteList.new " & sFilter
        Try
            Fill(sFilter)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Clears items and OK first, so a failed fill leaves an empty list and OK = False. sFilter is
    ''' inserted verbatim after WHERE and must be a complete condition, for example "AnlID = 5".
    ''' </summary>
    Public Function Fill(ByVal sFilter As String) As Boolean

        Dim Act As String = "Function Tab_AnlagenMesswerteList.Fill "
        Dim B_OK As Boolean = False
        Try
            OK = False
            items.Clear()


            ' The column list must contain every column Fill_U reads, including all 60 Messw
            ' columns, or each row conversion throws.
            Dim Sql = "SELECT MessID, AnlID, GUID, BerichtNr, Belegart, Datum, MitarbeiterNr, KurzBemerkung, Bemerkung, " &
                      "Messw01, Messw02, Messw03, Messw04, Messw05, Messw06, Messw07, Messw08, Messw09, Messw10, " &
                      "Messw11, Messw12, Messw13, Messw14, Messw15, Messw16, Messw17, Messw18, Messw19, Messw20, Messw21, Messw22, Messw23, Messw24, Messw25, Messw26, Messw27, Messw28, Messw29, Messw30, " &
                      "Messw31, Messw32, Messw33, Messw34, Messw35, Messw36, Messw37, Messw38, Messw39, Messw40, Messw41, Messw42, Messw43, Messw44, Messw45, Messw46, Messw47, Messw48, Messw49, Messw50, " &
                      "Messw51, Messw52, Messw53, Messw54, Messw55, Messw56, Messw57, Messw58, Messw59, Messw60  FROM AnlagenMesswerte " &
                      " WHERE " & sFilter

            B_OK = Fill_U(Sql)
            OK = B_OK


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return B_OK
    End Function


    ''' <summary>
    ''' Appends one object per row to items without clearing it, so a direct call adds to whatever
    ''' items already holds. Any SQL passed here must return the same column names that Fill
    ''' selects.
    ''' </summary>
    Public Function Fill_U(ByVal SQL As String) As Boolean

        Dim Act As String = "Function Tab_AnlagenMesswerteList.Fill_U "
        Dim B_OK As Boolean = False
        Try

            Dim dt As New DataTable

            If (DT_FromSQL(dt, SQL, "AnlagenMesswerte", "AnlagenMesswerte")) Then

                For Each row In dt.Rows

                    Dim obj As New Tab_AnlagenMesswerte
                    obj.MessID = c_int(row("MessID"))
                    obj.AnlID = c_int(row("AnlID"))
                    ' The row conversion uses the c_* helpers, while Tab_AnlagenMesswerte.Read
                    ' uses the col_* reader helpers, so the same record can pass through different
                    ' conversions.
                    obj.GUID = c_str(row("GUID"))
                    obj.BerichtNr = c_int(row("BerichtNr"))
                    obj.Belegart = c_str(row("Belegart"))
                    obj.Datum = c_Date(row("Datum"))
                    obj.MitarbeiterNr = c_int(row("MitarbeiterNr"))
                    obj.KurzBemerkung = c_str(row("KurzBemerkung"))
                    obj.Bemerkung = c_str(row("Bemerkung"))

                    ' The loop uses the object's MesswCount of 60 and builds column names with two
                    ' digits, for example i = 9 reads "Messw09".
                    For i = 1 To obj.MesswCount
                        obj.Messw(i) = c_str(row("Messw" & Format(i, "00")))
                    Next

                    ' If a later row throws, the rows added before it stay in items while B_OK
                    ' remains False.
                    items.Add(obj)

                Next

                B_OK = True
            End If


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return B_OK
    End Function


End Class
