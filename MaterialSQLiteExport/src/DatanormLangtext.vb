' Builds the long text for a Datanorm article row by combining its short texts, a long text looked
' up by number and a dimension text, choosing the mix from the tens digit of the row's text code.
' Get_DNLangtext is the entry point: it stores its settings and the preloaded Langtexte table in
' module fields, then looks up the long text through GetRowsByFilter. It expands the dimension
' text with getDNDimText and joins the parts with MakeDNLangtext and str_sNLs. getDNDimText reads
' the table stored by that call, so it depends on Get_DNLangtext having run first. af_MergeText
' fills placeholders with values pulled one by one from af_NextToken, which keeps its cursor in
' the module fields anf and pos between calls.
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Module DatanormLangtext
    Dim mServer As String = String.Empty
    Dim mUser As String = String.Empty
    Dim mPW As String = String.Empty
    Dim mPort As String = String.Empty
    Dim mMySQL_DB As String = String.Empty
    Dim mDB_Auswahl As Integer = 0
    Dim mMaterialMDB_Path As String = String.Empty
    ''' <summary>
    ''' Preloaded table filtered in memory. It needs LfKennz, LangtextNr and Langtext columns.
    ''' </summary>
    Dim mdt_Langtexte As DataTable
    ''' <summary>
    ''' Token cursor kept by af_NextToken across calls: pos holds the position of the last mark
    ''' found, or 0 to start over. getDNDimText declares locals with the same names, so its loop
    ''' does not move this cursor.
    ''' </summary>
    Dim anf As Integer
    Dim pos As Integer


#Region "Langtext"
    ''' <summary>
    ''' Runs SQL with the two named parameters against MySQL. Any error is logged, and the table is
    ''' returned as filled so far, possibly empty.
    ''' </summary>
    Private Function Get_Data_FromMySQL(ByVal SQL As String, ByVal LfKennz As String, ByVal LangtextNr As String) As DataTable
        'Daten über LfKennz und LangtextNr lesen
        Dim MyConString As String = "server=" & mServer & ";" & "user=" & mUser & ";" & "pwd=" & mPW & ";" & "database=" & mMySQL_DB & ";"
        Dim cn As New MySqlConnection(MyConString)
        Dim da As New MySqlDataAdapter()
        Dim dtResults As New DataTable()

        Using sqlcmd As New MySqlCommand(SQL, cn)
            sqlcmd.Parameters.AddWithValue("@LfKennz", LfKennz)
            sqlcmd.Parameters.AddWithValue("@LangtextNr", LangtextNr)

            Try
                cn.Open()
                da = New MySqlDataAdapter(sqlcmd)
                da.Fill(dtResults)
                cn.Close()
            Catch ex As Exception
                WriteErrorLog(ex.Message & " " & ex.StackTrace)
            End Try
        End Using

        Return dtResults
    End Function

    ''' <summary>
    ''' Same lookup against an Access file via the ACE OLE DB provider. OLE DB binds parameters by
    ''' position, so the AddWithValue calls must stay in the order the placeholders appear in SQL.
    ''' </summary>
    Private Function Get_Data_FromAccess(ByVal SQL As String, ByVal LfKennz As String, ByVal LangtextNr As String) As DataTable
        'Daten über LfKennz und LangtextNr lesen
        Dim AccessConnection As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & mMaterialMDB_Path
        Dim cn As New OleDbConnection(AccessConnection)
        Dim da As OleDbDataAdapter
        Dim dtResults As New DataTable()
        Dim olecmd As New System.Data.OleDb.OleDbCommand(SQL, cn)

        Try
            'Parameter aus Funktionsaufruf der Variablen zuweisen
            olecmd.Parameters.AddWithValue("@LfKennz", LfKennz)
            olecmd.Parameters.AddWithValue("@LangtextNr", LangtextNr)

            Try
                cn.Open()
                da = New OleDbDataAdapter(olecmd)
                da.Fill(dtResults)
                cn.Close()
            Catch Ex As Exception
                WriteErrorLog(Ex.Message & " " & Ex.StackTrace)
            End Try

        Finally
            If olecmd IsNot Nothing Then olecmd.Dispose()
        End Try

        Return dtResults
    End Function

    ''' <summary>
    ''' Copies the rows of dt that match a DataView filter expression into a new table. If the
    ''' expression cannot be evaluated, the error is logged and an empty table without columns is
    ''' returned, which callers read as zero rows.
    ''' </summary>
    Private Function GetRowsByFilter(dt As DataTable, Filter As String) As DataTable
        Dim dv As DataView
        Try
            dv = New DataView(dt, Filter, "", DataViewRowState.CurrentRows)
            Return dv.ToTable()
        Catch Ex As Exception
            WriteErrorLog(Ex.Message & " " & Ex.StackTrace)
            Return New DataTable
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string unless the row has both LfKennz and ArtikelNr. The row must contain
    ''' all seven columns read below, or the indexer throws.
    ''' </summary>
    Public Function Get_DNLangtext(row As DataRow, Server As String, User As String, PW As String, Port As String, MySQL_DB As String, DB_Auswahl As Integer,
                                   MaterialMDB_Path As String, dt_Langtexte As DataTable) As String
        Dim DNLangtext As String = "" 'Langtext aus Datanorm
        mServer = Server
        mUser = User
        mPW = PW
        mPort = Port
        mMySQL_DB = MySQL_DB
        mMaterialMDB_Path = MaterialMDB_Path
        mDB_Auswahl = DB_Auswahl
        mdt_Langtexte = dt_Langtexte

        Dim Kurztext1 As String
        Dim Kurztext2 As String
        Dim Dimtext As String
        Dim LangtextNr As String
        Dim LfKennz As String
        Dim Materialnummer As String
        Dim TextKennz As Integer

        'Variablen für Langtext füllen
        LfKennz = row("LfKennz").ToString()
        Materialnummer = row("ArtikelNr").ToString()
        TextKennz = 0
        ' A missing or non-numeric TextKennz leaves 0, which MakeDNLangtext maps to mix 3.
        Integer.TryParse(row("TextKennz").ToString(), TextKennz)
        Kurztext1 = row("Kurztext1").ToString()
        Kurztext2 = row("Kurztext2").ToString()
        Dimtext = row("Dimtext").ToString()
        LangtextNr = row("LangtextNr").ToString()

        'wenn LfKennz und Materialnummer angegeben sind
        If LfKennz <> "" And Materialnummer <> "" Then
            'Langtext über die Langtextnummer aus Import herauslesen
            If Not String.IsNullOrEmpty(Trim(LangtextNr)) Then
                Dim dt_Langtext As New DataTable
                Dim SQL2 As String = "SELECT * FROM Langtexte " &
                                     "WHERE LfKennz = @LfKennz " &
                                     "AND LangtextNr = @LangtextNr"
                ' When several rows match, the loop keeps the last row's text.
                dt_Langtext = GetRowsByFilter(dt_Langtexte, "LfKennz = '" & LfKennz & "' AND LangtextNr = '" & LangtextNr & "'")
                If dt_Langtext.Rows.Count > 0 Then
                    For Each row2 As DataRow In dt_Langtext.Rows
                        DNLangtext = row2("Langtext").ToString
                    Next
                    If DNLangtext <> "" Then
                        ' str_Trim inside str_sNLs strips this line break again, so it never
                        ' reaches the result.
                        DNLangtext = DNLangtext & vbCrLf
                    End If
                End If
            End If
            'Wenn der Dimtext nicht leer ist
            If Not String.IsNullOrEmpty(Dimtext) Then
                'Über die Funktion den Dimtext suchen
                Dimtext = getDNDimText(Dimtext, LfKennz)
            End If
            'Langtext aus Import und Dimtext zusammenfügen
            DNLangtext = MakeDNLangtext(Kurztext1, Kurztext2, DNLangtext, Dimtext, TextKennz)
        End If

        Return DNLangtext
    End Function

    Public Function MakeDNLangtext(sKurztext1 As String, sKurztext2 As String, sLangtext As String, sDimtext As String, Optional iKennz As Integer = 0) As String

        MakeDNLangtext = ""

        Dim iKennz10 As Integer

        iKennz10 = iKennz
        ' Only the tens digit selects the mix: for example, 42 \ 10 = 4 gives Kurztext1, Kurztext2
        ' and Langtext. Codes 0 to 9 give 0 and fall back to 3, which is Langtext plus Dimtext.
        If iKennz10 <> 0 Then iKennz10 = iKennz10 \ 10
        If iKennz10 = 0 Then iKennz10 = 3

        ' Tens digits outside 1 to 6, for example code 75 giving 7, match no case and return an
        ' empty string.
        Select Case iKennz10

            Case 1 ' Text fuer Standardposition
                MakeDNLangtext = sLangtext ' Satzbeschreibung
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sKurztext2)
            Case 2 ' AD fuer Positionen die nach istP in der BV-Position aufgehen
                MakeDNLangtext = sKurztext1 ' Kurzbeschreibung
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sDimtext)
            Case 3 ' Text + Leistungsverzeichnis Dimtext
                MakeDNLangtext = sLangtext
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sDimtext)
            Case 4 ' alles
                MakeDNLangtext = sKurztext1
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sKurztext2)
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sLangtext)
            Case 5
                MakeDNLangtext = sKurztext1
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sKurztext2)
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sDimtext)
            Case 6
                MakeDNLangtext = sKurztext1
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sKurztext2)
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sLangtext)
                MakeDNLangtext = str_sNLs(MakeDNLangtext, sDimtext)
        End Select

    End Function

    ''' <summary>
    ''' Joins the two trimmed texts with a line break only when both are non-empty; otherwise it
    ''' returns whichever one is non-empty. A non-zero lmaxLen caps the result: with 10, a
    ''' 25-character result keeps its first 10 characters and gets a marker naming the limit.
    ''' </summary>
    Public Function str_sNLs(v1 As String, v2 As String, Optional lmaxLen As Long = 0) As String
        Dim CRLF As String = vbNewLine
        Dim s1 As String
        Dim s2 As String
        Dim RS As String

        s1 = str_Trim(v1)
        s2 = str_Trim(v2)

        If Len(s1) Then
            If Len(s2) Then
                RS = s1 & CRLF & s2
            Else
                RS = s1
            End If
        Else
            RS = s2
        End If

        If lmaxLen Then
            If Len(RS) > lmaxLen Then
                RS = Left(RS, lmaxLen) & " ... #Text gekürzt " & lmaxLen & " Zeichen#"
            End If
        End If

        Return RS
    End Function

    ''' <summary>
    ''' RTrim removes trailing spaces only. The loops then peel off trailing LF-CR and CR-LF pairs,
    ''' so text followed by two CR-LF pairs and two spaces ends as the bare text. A lone trailing CR
    ''' or LF is kept.
    ''' </summary>
    Public Function str_Trim(s As Object) As Object
        Dim trimmed As String
        trimmed = RTrim(s)
        Do While Right(trimmed, 2) = vbLf & vbCr
            trimmed = Left(trimmed, Len(trimmed) - 2)
        Loop
        Do While Right(trimmed, 2) = vbCrLf
            trimmed = Left(trimmed, Len(trimmed) - 2)
        Loop
        Return trimmed
    End Function

    ''' <summary>
    ''' Expands a structured dimension text in which each CR-LF separated line starts with a
    ''' one-letter code and a bar, such as F|text or T|number. Text without a bar at the second
    ''' position is returned unchanged.
    ''' </summary>
    Public Function getDNDimText(sDimtext As String, sLf As String)

        Dim SQL2 As String
        Dim dt_Langtext As DataTable
        Dim row2 As DataRow

        Dim CRLF As String
        Dim pos As Integer
        Dim anf As Integer

        Dim DBText As String
        Dim v1 As String
        Dim Sa As String
        Dim s1 As String
        Dim Kennz As String
        Dim nl As Integer

        getDNDimText = "" : CRLF = vbCrLf

        anf = 1 : pos = 1 : s1 = ""

        'Nur wenn der Dimtext mit "|" getrennt ist.
        If Mid(sDimtext, 2, 1) = "|" Then
            Do
                ' The last line has no trailing CR-LF, so pos becomes 0, the rest of the text is
                ' taken and the loop ends after this pass.
                pos = InStr(anf, sDimtext, CRLF)
                If pos Then
                    v1 = Mid(sDimtext, anf, pos - anf)
                    anf = pos + 2
                Else
                    v1 = Mid(sDimtext, anf)
                End If
                Sa = ""
                DBText = ""

                Kennz = strLeft(v1, 1)
                v1 = Mid(v1, 3)

                Select Case Kennz
                    ' The E payload is number|values: the long text with that number is looked up,
                    ' and its $ placeholders are filled from the values via getDNEinfText.
                    Case "E" ' Langtext aus DBText
                        nl = InStr(v1, "|")
                        If nl Then
                            'Daten über LfKennz und Textnummer holen
                            SQL2 = "SELECT * FROM Langtexte " &
                               "WHERE LfKennz = @LfKennz " &
                               "AND LangtextNr = @LangtextNr"
                            dt_Langtext = New DataTable
                            dt_Langtext = GetRowsByFilter(mdt_Langtexte, "LfKennz = '" & sLf & "' AND LangtextNr = '" & strLeft(v1, nl - 1) & "'")
                            If dt_Langtext.Rows.Count > 0 Then
                                For Each row2 In dt_Langtext.Rows
                                    DBText = row2("Langtext").ToString
                                Next
                            End If
                            If Len(DBText) Then Sa = getDNEinfText(DBText, Mid(v1, nl + 1))
                        End If
                    ' The T payload is just a long text number, and the text found is used as is.
                    Case "T" 'Langtext aus DBText
                        SQL2 = "SELECT * FROM Langtexte " &
                               "WHERE LfKennz = @LfKennz " &
                               "AND LangtextNr = @LangtextNr"
                        dt_Langtext = New DataTable
                        dt_Langtext = GetRowsByFilter(mdt_Langtexte, "LfKennz = '" & sLf & "' AND LangtextNr = '" & v1 & "'")
                        If dt_Langtext.Rows.Count > 0 Then
                            For Each row2 In dt_Langtext.Rows
                                DBText = row2("Langtext").ToString
                            Next
                        End If
                        If Len(DBText) Then Sa = DBText

                    ' The F payload is taken literally. Lines with any other code, and empty
                    ' lines, contribute nothing.
                    Case "F" ' Folgend kein

                        Sa = v1
                End Select

                ' Only non-empty pieces are joined with CR-LF, so lines that resolve to nothing
                ' leave no blank line.
                If Len(Sa) Then

                    If Len(s1) Then
                        s1 = s1 & CRLF
                    End If
                    s1 = s1 & Sa
                End If

            Loop While pos
        Else
            s1 = sDimtext
        End If
        Return s1

    End Function

    Public Function getDNEinfText(sEText As String, sVars As String) As String

        'Erweiterungstext lesen
        Return af_MergeText(sEText, sVars, "$")

    End Function

    ''' <summary>
    ''' Overwrites each run of consecutive mark characters in sText with the next token from sEinf,
    ''' padded with spaces or cut to the run's length, so the text length never changes. For
    ''' example, "Width $$$ mm" with values "12$" gives "Width 12  mm". Only the first character of
    ''' sMark is used.
    ''' </summary>
    Public Function af_MergeText(sText As String, sEinf As String, sMark As String)
        Dim v1 As String, RS As String
        Dim n As Integer, m As Integer, l As Integer
        RS = sText
        ' If format codes
        If Len(sMark) > 1 Then sMark = strLeft(sMark, 1)
        ' An empty buffer finds nothing, which sets pos to 0, so the next call reads from the
        ' start of sEinf.
        v1 = af_NextToken("", sMark)
        n = 0
        Do
            n = n + 1
            'Für jeden Text n
            n = InStr(n, RS, sMark)

            If n Then
                m = n
                Do
                    m = m + 1
                Loop Until Mid(RS, m, 1) <> sMark
                l = m - n
                v1 = af_NextToken(sEinf, sMark)
                'Text auf "l" beschneiden
                If Len(v1) < l Then v1 = v1 & Space(l - Len(v1))
                If Len(v1) > l Then v1 = strLeft(v1, l)
                Mid(RS, n, l) = v1 'text auffüllen

            End If
        Loop Until n <= 0 Or v1 = vbNullChar
        af_MergeText = RS
    End Function

    ''' <summary>
    ''' Returns the text between the cursor and the next mark in bf and moves the cursor past that
    ''' mark. For "12$34$", successive calls return "12", then "34", then vbNullChar, after which
    ''' pos is 0 again. A value not followed by a mark is never returned.
    ''' </summary>
    Public Function af_NextToken(bf As String, mark As String) As String

        anf = IIf(pos = 0, 1, pos + Len(mark)) ' Zählervariable anf berechnen falls pos gleich 0 => anf gleich 1
        pos = InStr(anf, bf, mark) 'suche nach Tokentext

        If pos = 0 Then 'Falls kein Token gefunden wurde gib NULL zurück
            af_NextToken = vbNullChar
        Else
            af_NextToken = Mid(bf, anf, pos - anf)
        End If

    End Function

    ''' <summary>
    ''' Clamps nLen to the string length, so a short text comes back whole instead of throwing.
    ''' </summary>
    Public Function strLeft(sText As String, nLen As Integer) As String
        If nLen > sText.Length Then nLen = sText.Length
        Return sText.Substring(0, nLen)
    End Function


#End Region


End Module
