Partial Public Class Tab_AnlagenList

    ''' <summary>
    ''' Runs SQL through DT_FromSQL and appends one Tab_Anlagen per row to items. Items is not
    ''' cleared first, so repeated calls accumulate rows. It returns True even when there are zero
    ''' rows.
    ''' </summary>
    Function Fill_U(SQL As String) As Boolean
        Dim Log As String = "Function Tab_AnlagenList.Fill_U "
        Dim RetBool As Boolean = False
        Try
            Dim dt As New DataTable()
            If (DT_FromSQL(dt, SQL, "Anlagen", "Anlagen")) Then
                Dim item, i As Object
                For Each item In dt.Rows
                    Dim data As New Tab_Anlagen

                    data.AnlID = c_int(item("AnlID"))

                    data.ObjID = c_int(item("ObjID"))
                    ' GUID goes through c_GUID2Str instead of c_str.
                    data.GUID = c_GUID2Str(item("GUID"))
                    data.AnlTypeID = c_int(item("AnlTypeID"))
                    data.Hinweis = c_str(item("Hinweis"))
                    data.LetzteWartung = c_Date(item("LetzteWartung"))
                    data.Spezielles = c_str(item("Spezielles"))

                    ' Column names are built with two digits, so i = 7 reads column "Anl07". The
                    ' result set must contain every Anl column up to AnlCount. Otherwise the
                    ' exception is logged, the method returns False, and the rows already added
                    ' stay in items.
                    For i = 1 To data.AnlCount
                        data.Anl(i) = c_str(item("Anl" & Format(i, "00")))
                    Next

                    items.Add(data)
                Next
                RetBool = True
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return RetBool
    End Function

End Class
