Public Class Tab_AnlagenList

    Property OK As Boolean = False
    Property items As List(Of Tab_Anlagen) = New List(Of Tab_Anlagen)()

#Region "Constr"
    Sub New(sFilter As String)
        Dim Log As String = "Sub Tab_AnlagenList.new " & sFilter
        Try
            Fill(sFilter)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub
#End Region

    Function Fill(sFilter As String) As Boolean
        Dim Log As String = "Function Tab_AnlagenList.Fill "
        Dim RetBool As Boolean = False
        Try
            OK = False
            items.Clear()

            Dim sql As String = "SELECT AnlID, ObjID, GUID, AnlTypeID, Hinweis, LetzteWartung, Spezielles, Anl01, Anl02, Anl03, Anl04, Anl05, Anl06, Anl07, Anl08, Anl09, Anl10, Anl11, Anl12, Anl13, Anl14, Anl15, Anl16, Anl17, Anl18, Anl19, Anl20, Anl21, Anl22, Anl23, Anl24, Anl25, Anl26, Anl27, Anl28, Anl29, Anl30, Anl31, Anl32, Anl33, Anl34, Anl35, Anl36, Anl37, Anl38, Anl39, Anl40, Anl41, Anl42, Anl43, Anl44, Anl45, Anl46, Anl47, Anl48, Anl49, Anl50, Anl51, Anl52, Anl53, Anl54, Anl55, Anl56, Anl57, Anl58, Anl59, Anl60  FROM Anlagen  WHERE " & sFilter
            Fill_U(sql)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return RetBool
    End Function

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
                    data.GUID = c_GUID2Str(item("GUID"))
                    data.AnlTypeID = c_int(item("AnlTypeID"))
                    data.Hinweis = c_str(item("Hinweis"))
                    data.LetzteWartung = c_Date(item("LetzteWartung"))
                    data.Spezielles = c_str(item("Spezielles"))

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
