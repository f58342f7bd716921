''' <summary>
''' Runs a SELECT on the Kdn table and turns each returned row into a Tab_Kdn held in items. The
''' constructor calls Fill, which builds the query from a caller-supplied condition and passes it to
''' Fill_U to read and map the rows. OK, count and items are shared state that each load resets or
''' rebuilds. Errors are logged and swallowed rather than thrown.
''' </summary>
Public Class Tab_KdnList
    Public Property OK As Boolean = False
    Public Property count As Integer
    Public Property items As List(Of Tab_Kdn) = New List(Of Tab_Kdn)
    Public Sub New(ByVal sFilter As String)
        Dim sFunk As String = "Sub Tab_KdnList.new " & sFilter

        ' The constructor cannot report failure, so callers must read OK afterwards.
        Try
            Fill(sFilter)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog(, sFunk, , 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' sFilter is appended verbatim after WHERE, so it must be a complete condition such as "Nr =
    ''' 5".
    ''' </summary>
    Public Function Fill(ByVal sFilter As String) As Boolean
        Dim sFunk As String = "Function Tab_KdnList.Fill "
        Dim bOK As Boolean = False

        Try
            ' Resetting first means a failed reload leaves OK False, items empty and count 0
            ' instead of stale data.
            OK = False
            items.Clear()
            count = 0
            Dim sSQL As String
            ' Columns whose names contain ß or a hyphen are backquoted so the SQL parser accepts
            ' them.
            sSQL = "SELECT `Nr`, `Matchcode`, `Anrede`, `Name1`, `Name2`, `Name3`, `Straße`, `S-PLZ`, `S-Ort`, `Ansprechpartner`, `Briefanrede`, " +
                "`Tel1`, `Tel2`, `Tel3`, `Tel4`, `Fax`, `Bemerkungen`, `Hinweis`, " +
                "`MwSt`, `KzMwStAnwenden`, `ArtikelTreeID`  " +
                "FROM Kdn  " +
                "WHERE " & sFilter
            bOK = Fill_U(sSQL)
            OK = bOK
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog(, sFunk, , 1, ex.Message, ex.StackTrace)
        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' Fill_U does not clear items, so calling it directly appends rows while count holds only this
    ''' call's rows.
    ''' </summary>
    Public Function Fill_U(ByVal SQL As String) As Boolean
        Dim sFunk As String = "Function Tab_KdnList.Fill_U "
        Dim bOK As Boolean = False

        Try
            Dim dt As DataTable
            dt = New DataTable
            ' When DT_FromSQL returns False, no rows are read and the method returns False.
            If DT_FromSQL(dt, SQL, "Kdn", "Kdn") Then
                count = 0
                For Each r In dt.Rows
                    count += 1
                    Dim Tab As New Tab_Kdn
                    Tab.Nr = c_int(r("Nr"))
                    Tab.Matchcode = c_str(r("Matchcode"))
                    Tab.Anrede = c_str(r("Anrede"))
                    Tab.Name1 = c_str(r("Name1"))
                    Tab.Name2 = c_str(r("Name2"))
                    Tab.Name3 = c_str(r("Name3"))
                    Tab.Strasse = c_str(r("Straße"))
                    Tab.SPLZ = c_str(r("S-PLZ"))
                    Tab.SOrt = c_str(r("S-Ort"))
                    Tab.Ansprechpartner = c_str(r("Ansprechpartner"))
                    Tab.Briefanrede = c_str(r("Briefanrede"))
                    Tab.Tel1 = c_str(r("Tel1"))
                    Tab.Tel2 = c_str(r("Tel2"))
                    Tab.Tel3 = c_str(r("Tel3"))
                    Tab.Tel4 = c_str(r("Tel4"))
                    Tab.Fax = c_str(r("Fax"))
                    Tab.Bemerkungen = c_str(r("Bemerkungen"))
                    Tab.Hinweis = c_str(r("Hinweis"))
                    Tab.MwSt = c_dbl(r("MwSt"))
                    Tab.KzMwStAnwenden = c_bool(r("KzMwStAnwenden"))
                    Tab.ArtikelTreeID = c_int(r("ArtikelTreeID"))
                    items.Add(Tab)
                Next
                ' Success is reported even when the query matches no rows, leaving count at 0.
                bOK = True
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog(, sFunk, , 1, ex.Message, ex.StackTrace)
        End Try
        Return bOK
    End Function

End Class
