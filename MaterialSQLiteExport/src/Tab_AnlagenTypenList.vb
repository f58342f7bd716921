' Loads rows of the AnlagenTypen table into a list of Tab_AnlagenTypen objects, one item per row.
' The constructor calls Fill, which clears the list, builds a SELECT with an optional WHERE clause
' and passes it to Fill_U. Fill_U reads the rows into a DataTable and copies each column into a
' new item. OK records whether the last Fill succeeded. Each method catches its own exceptions and
' logs them to both WriteErrorLog and cWSLog instead of rethrowing.
Option Strict Off
Option Explicit On
Partial Public Class Tab_AnlagenTypenList
    ''' <summary>
    ''' Stays False after the constructor if loading failed, because the constructor swallows
    ''' exceptions.
    ''' </summary>
    Public Property OK As Boolean
    Public Property items As List(Of Tab_AnlagenTypen)

    ''' <summary>
    ''' sFilter is raw SQL placed after WHERE; pass an empty string to load every row.
    ''' </summary>
    Public Sub New(ByVal sFilter As String)
        OK = False
        items = New List(Of Tab_AnlagenTypen)

        Dim sFunctionName As String = "Sub Tab_AnlagenTypenList.new " & sFilter
        Try
            Call Fill(sFilter)
        Catch ex As Exception
            Call WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog("", sFunctionName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Public Function Fill(ByVal sFilter As String) As Boolean
        Dim sFunctionName As String = "Function Tab_AnlagenTypenList.Fill "
        Fill = False

        Dim sSQL As String
        Try
            OK = False
            ' Clearing here makes Fill replace the list, while Fill_U on its own only appends to
            ' it.
            items.Clear()

            sSQL = "SELECT AnlTypeID, AnlTypeBez, AnlFld01, AnlFld02, AnlFld03, AnlFld04, AnlFld05, AnlFld06, AnlFld07, AnlFld08, AnlFld09, AnlFld10, AnlFld11, AnlFld12, AnlFld13, AnlFld14, AnlFld15, AnlFld16, AnlFld17, AnlFld18, AnlFld19, AnlFld20, AnlFld21, AnlFld22, AnlFld23, AnlFld24, AnlFld25, AnlFld26, AnlFld27, AnlFld28, AnlFld29, AnlFld30, AnlFld31, AnlFld32, AnlFld33, AnlFld34, AnlFld35, AnlFld36, AnlFld37, AnlFld38, AnlFld39, AnlFld40, AnlFld41, AnlFld42, AnlFld43, AnlFld44, AnlFld45, AnlFld46, AnlFld47, AnlFld48, AnlFld49, AnlFld50, AnlFld51, AnlFld52, AnlFld53, AnlFld54, AnlFld55, AnlFld56, AnlFld57, AnlFld58, AnlFld59, AnlFld60, MesswFld01, MesswFld02, MesswFld03, MesswFld04, MesswFld05, MesswFld06, MesswFld07, MesswFld08, MesswFld09, MesswFld10, MesswFld11, MesswFld12, MesswFld13, MesswFld14, MesswFld15, MesswFld16, MesswFld17, MesswFld18, MesswFld19, MesswFld20, MesswFld21, MesswFld22, MesswFld23, MesswFld24, MesswFld25, MesswFld26, MesswFld27, MesswFld28, MesswFld29, MesswFld30, MesswFld31, MesswFld32, MesswFld33, MesswFld34, MesswFld35, MesswFld36, MesswFld37, MesswFld38, MesswFld39, MesswFld40, MesswFld41, MesswFld42, MesswFld43, MesswFld44, MesswFld45, MesswFld46, MesswFld47, MesswFld48, MesswFld49, MesswFld50, MesswFld51, MesswFld52, MesswFld53, MesswFld54, MesswFld55, MesswFld56, MesswFld57, MesswFld58, MesswFld59, MesswFld60 " &
                    " FROM AnlagenTypen "
            ' With Option Strict Off, a nonzero length converts to True, so an empty or Nothing
            ' filter adds no WHERE clause.
            If Len(sFilter) Then sSQL &= " WHERE " & sFilter

            OK = Fill_U(sSQL)
            Fill = OK

        Catch ex As Exception
            Call WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog("", sFunctionName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Function

    Public Function Fill_U(ByVal SQL As String) As Boolean
        Dim sFunctionName As String = "Function Tab_AnlagenTypenList.Fill_U "
        Fill_U = False

        Try
            Dim oDT = New System.Data.DataTable
            ' When DT_FromSQL returns False, the method returns False and items is left unchanged.
            If DT_FromSQL(oDT, SQL, "AnlagenTypen", "AnlagenTypen") Then
                For Each oRow In oDT.Rows
                    Dim oItem As New Tab_AnlagenTypen
                    oItem.AnlTypeID = c_int(oRow("AnlTypeID"))
                    oItem.AnlTypeBez = c_str(oRow("AnlTypeBez"))

                    ' Format pads the index to two digits, so i = 7 reads column AnlFld07.
                    For i = 1 To oItem.AnlFldCount
                        oItem.AnlFld(i) = c_str(oRow("AnlFld" & Format(i, "00")))
                    Next
                    For i = 1 To oItem.MesswFldCount
                        oItem.MesswFld(i) = c_str(oRow("MesswFld" & Format(i, "00")))
                    Next
                    ' If a row throws partway through, the rows already added stay in items and
                    ' the method returns False.
                    items.Add(oItem)
                Next
                Fill_U = True
            End If

        Catch ex As Exception
            Call WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog("", sFunctionName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Function

End Class
