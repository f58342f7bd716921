' Loads the Anlagen rows matching a condition supplied by the caller into items, with Fill run
' once on construction. OK mirrors the outcome of the last Fill, and items is cleared first, so
' calling Fill again replaces the list instead of appending to it.
Partial Public Class Tab_AnlagenList
    Public Property OK As Boolean = False
    Public Property items As List(Of Tab_Anlagen)

    ''' <summary>
    ''' items must exist before Fill runs, because Fill clears it.
    ''' </summary>
    Public Sub New(ByVal sFilter As String)
        items = New List(Of Tab_Anlagen)

        Dim csFunc As String = "Sub Tab_AnlagenList.new " & sFilter
        Try
            Fill(sFilter)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Public Function Fill(ByVal sFilter As String) As Boolean
        Const csFunc As String = "Function Tab_AnlagenList.Fill " & Nix
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String

            OK = False
            items.Clear()

            ' sFilter is appended verbatim after WHERE, so it must be a complete condition; for
            ' example, "ObjID = 5" ends the statement with WHERE ObjID = 5.
            sSQL = "SELECT AnlID, ObjID, GUID, AnlTypeID, Hinweis, LetzteWartung, Spezielles, Anl01, Anl02, Anl03, Anl04, Anl05, Anl06, Anl07, Anl08, Anl09, Anl10, Anl11, Anl12, Anl13, Anl14, Anl15, Anl16, Anl17, Anl18, Anl19, Anl20, Anl21, Anl22, Anl23, Anl24, Anl25, Anl26, Anl27, Anl28, Anl29, Anl30, Anl31, Anl32, Anl33, Anl34, Anl35, Anl36, Anl37, Anl38, Anl39, Anl40, Anl41, Anl42, Anl43, Anl44, Anl45, Anl46, Anl47, Anl48, Anl49, Anl50, Anl51, Anl52, Anl53, Anl54, Anl55, Anl56, Anl57, Anl58, Anl59, Anl60 " _
                & " FROM Anlagen " _
                & " WHERE " & sFilter
            ' Fill_U runs the query, and its Boolean result becomes both OK and the return value;
            ' an exception leaves both False.
            bRet = Fill_U(sSQL)
            OK = bRet

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
        End Try
        Return bRet
    End Function


End Class
