' Loads KdnObj rows into Tab_KdnObj objects and supplies null-tolerant conversions and small file
' helpers. Tab_KdnObjList builds a SELECT from a caller's filter, has DT_FromSQL fill a DataTable,
' and converts each column through c_int and c_str. It reports progress through the ProBar2 values
' and writes failures to the error log and cWSLog rather than rethrowing them. The module
' functions turn Nothing or DBNull into empty text, 0, False or the default Date, and wrap file
' deletion, zipping, RTF stripping and the application folder path.
#Region "Auftrag"
Public Class Tab_KdnObjList
    ''' <summary>
    ''' OK and count describe the last Fill. OK is True only when the query succeeded, and after a
    ''' complete load count equals items.Count.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property count As Integer
    Public Property items As New List(Of Tab_KdnObj)

    ''' <summary>
    ''' Exceptions are logged, not rethrown, so callers check OK to tell an empty result from a
    ''' failed one.
    ''' </summary>
    Public Sub New(ByVal sFilter As String)
        Dim sFunctionName As String = "Sub Tab_KdnObjList.new " & sFilter
        Try
            Fill(sFilter)
        Catch ex As Exception
            WriteErrorLog(ex, ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunctionName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Function Fill(sFilter As String) As Boolean
        Dim sFunctionName As String = "Function Tab_KdnObjList.Fill "
        Fill = False
        ' Resetting first means a failed query leaves OK False, items empty and count 0, not data
        ' from an earlier load.
        Try
            OK = False
            items.Clear()
            count = 0

            ' sFilter is appended unchanged after WHERE, so it must be a complete SQL condition
            ' such as KundenNr = 12. The backticks quote column names that hold ß or a hyphen.
            Dim SQL = "SELECT `ObjID`, `KundenNr`, `GUID`, `Objekt`, `ObjAnrede`, `ObjBriefanrede`, `ObjMatchcode`, `ObjAnsprechpartner`, `ObjName1`, `ObjName2`, `ObjName3`, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, `ObjTel1`, `ObjTel2`, `ObjTel3`, `ObjTel4`, `ObjFax`, `Objwww`, `ObjBemerkungen`, `ObjHinweis`, `ObjLaengengrad`, `ObjBreitengrad`  FROM KdnObj " & _
                " WHERE " & sFilter
            OK = Fill_U(SQL)
            Fill = OK
        Catch ex As Exception
            WriteErrorLog(ex, ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunctionName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Appends to items without clearing it, so calling Fill_U directly adds to what a previous
    ''' load left; Fill clears first. When DT_FromSQL fails, Fill_U returns False and leaves items
    ''' untouched.
    ''' </summary>
    Function Fill_U(SQL As String) As Boolean
        Dim sFunctionName As String = "Function Tab_KdnObjList.Fill_U "
        Fill_U = False
        Try
            Dim dt As New DataTable
            If DT_FromSQL(dt, SQL, "KdnObj", "KdnObj") = True Then
                count = 0
                ProBar2_Text = "Lese KdnObj " & dt.Rows.Count
                ProBar2_Max = dt.Rows.Count
                ' For 10 rows the text runs from "Lese KdnObj 1/10" to "Lese KdnObj 10/10" while
                ' ProBar2_Value climbs to ProBar2_Max. If a conversion throws mid-loop, the rows
                ' read so far stay in items and the result is False.
                For Each row In dt.Rows
                    count = count + 1
                    ProBar2_Text = "Lese KdnObj " & count & "/" & dt.Rows.Count
                    ProBar2_Value = count
                    Dim cT As New Tab_KdnObj
                    cT.ObjID = c_int(row("ObjID"))
                    cT.KundenNr = c_int(row("KundenNr"))
                    cT.GUID = c_str(row("GUID"))
                    cT.Objekt = c_str(row("Objekt"))
                    cT.ObjAnrede = c_str(row("ObjAnrede"))
                    cT.ObjBriefanrede = c_str(row("ObjBriefanrede"))
                    cT.ObjMatchcode = c_str(row("ObjMatchcode"))
                    cT.ObjAnsprechpartner = c_str(row("ObjAnsprechpartner"))
                    cT.ObjName1 = c_str(row("ObjName1"))
                    cT.ObjName2 = c_str(row("ObjName2"))
                    cT.ObjName3 = c_str(row("ObjName3"))
                    ' Columns with ß or a hyphen map to the ASCII property names ObjStrasse,
                    ' ObjSPLZ and ObjSOrt.
                    cT.ObjStrasse = c_str(row("ObjStraße"))
                    cT.ObjSPLZ = c_str(row("ObjS-PLZ"))
                    cT.ObjSOrt = c_str(row("ObjS-Ort"))
                    cT.ObjTel1 = c_str(row("ObjTel1"))
                    cT.ObjTel2 = c_str(row("ObjTel2"))
                    cT.ObjTel3 = c_str(row("ObjTel3"))
                    cT.ObjTel4 = c_str(row("ObjTel4"))
                    cT.ObjFax = c_str(row("ObjFax"))
                    cT.Objwww = c_str(row("Objwww"))
                    cT.ObjBemerkungen = c_str(row("ObjBemerkungen"))
                    cT.ObjHinweis = c_str(row("ObjHinweis"))
                    ' Coordinates stay strings; no numeric parsing happens here.
                    cT.ObjLaengengrad = c_str(row("ObjLaengengrad"))
                    cT.ObjBreitengrad = c_str(row("ObjBreitengrad"))

                    items.Add(cT)
                Next
                Fill_U = True
            End If

        Catch ex As Exception
            WriteErrorLog(ex, ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFunctionName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Function
End Class
#End Region

Public Class Ws_Log

    Function WriteLog(s1 As String, s2 As String, s3 As String, l1 As Long, s4 As String, s5 As String, l2 As Long, s6 As String, s7 As String) As Boolean
        WriteLog = False
        Try

        Catch ex As Exception

        End Try
    End Function


    Function WriteLog(Aktion As String, Zusatzinfo As String, Dateiname As String) As Boolean
        WriteLog = False
        Try

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' The six-argument calls in Tab_KdnObjList resolve to this overload, passing 1 as isErr.
    ''' </summary>
    Function WriteLog(Optional Aktion As String = "", Optional Zusatzinfo As String = "", Optional Dateiname As String = "", Optional isErr As Integer = 0, Optional MeldungKurz As String = "", Optional MeldungLang As String = "") As Boolean
        WriteLog = False
        Try

        Catch ex As Exception

        End Try
    End Function

End Class

Module modGeneric
    Public Const Nix As String = ""

    Public Function c_str(ByVal value As Object) As String
        If IsNothing(value) OrElse IsDBNull(value) Then Return ""
        Return value.ToString
    End Function

    ''' <summary>
    ''' Non-numeric input gives 0. CInt rounds ties to even, so "2.5" gives 2 and "3.5" gives 4, and
    ''' a value beyond the Integer range raises an OverflowException that is not caught here.
    ''' </summary>
    Public Function c_int(ByVal value As Object) As Integer
        If IsNothing(value) OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return 0
        Return CInt(value)
    End Function

    Public Function c_lng(ByVal value As Object) As Long
        If IsNothing(value) OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return 0
        Return CLng(value)
    End Function

    Public Function c_dbl(ByVal value As Object) As Double
        If IsNothing(value) OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return 0
        Return CDbl(value)
    End Function

    ''' <summary>
    ''' CBool accepts "True", "False" and numbers, where 0 is False and any other number True. Any
    ''' other value makes CBool throw, and that exception becomes False.
    ''' </summary>
    Public Function c_bool(ByVal value As Object) As Boolean
        If IsNothing(value) OrElse IsDBNull(value) Then Return False
        Try
            Return CBool(value)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returning Nothing yields Date.MinValue, so callers detect a missing date by comparing with
    ''' it.
    ''' </summary>
    Public Function c_date(ByVal value As Object) As Date
        If IsNothing(value) OrElse IsDBNull(value) OrElse Not IsDate(value) Then Return Nothing
        Return CDate(value)
    End Function

    ''' <summary>
    ''' Left returns the whole string when n exceeds its length, and throws for a negative n.
    ''' </summary>
    Public Function c_left(ByVal text As Object, ByVal n As Integer) As String
        Return Left(c_str(text), n)
    End Function

    ''' <summary>
    ''' Binary GUID columns arrive as a Byte array, which must be 16 bytes or the Guid constructor
    ''' throws. Any other value goes through c_str.
    ''' </summary>
    Public Function c_GUID2Str(ByVal value As Object) As String
        If TypeOf value Is Byte() Then Return New Guid(CType(value, Byte())).ToString
        Return c_str(value)
    End Function

    Public Sub hwMsg_OK(ByVal text As String)
        MessageBox.Show(text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' True when the file is gone afterwards, also when it never existed.
    ''' </summary>
    Public Function File_Delete(ByVal sPath As String) As Boolean
        Try
            If IO.File.Exists(sPath) Then IO.File.Delete(sPath)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
        ' Checking again rather than trusting Delete means a file whose deletion failed, for
        ' example because it was locked, yields False after the failure is logged.
        Return Not IO.File.Exists(sPath)
    End Function

    ''' <summary>
    ''' Packs each file under its file name into a new archive; an archive already there is replaced.
    ''' </summary>
    Public Function zipCreate(ByVal zipPath As String, ByVal files As List(Of String)) As Boolean
        Try
            ' ZipArchiveMode.Create opens the target as a new file and fails if it already exists,
            ' hence the deletion first; if the delete fails, nothing is written.
            If File_Delete(zipPath) = False Then Return False
            ' Disposing the archive at End Using writes its central directory. An exception in the
            ' loop still disposes it, leaving a partial archive on disk while the function returns
            ' False.
            Using zip As IO.Compression.ZipArchive = IO.Compression.ZipFile.Open(zipPath, IO.Compression.ZipArchiveMode.Create)
                For Each sFile In files
                    ' Entries are named by file name alone, so two same-named files from different
                    ' folders become two entries with the same name.
                    IO.Compression.ZipFileExtensions.CreateEntryFromFile(zip, sFile, file_GetFilename(sFile))
                Next
            End Using
            Return True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Return False
        End Try
    End Function

    Public Function file_GetFilename(ByVal sPath As String) As String
        Return IO.Path.GetFileName(sPath)
    End Function

    ''' <summary>
    ''' The plain text of a long text stored as RTF; any other text comes back unchanged.
    ''' </summary>
    Public Function plaintext(ByVal text As String) As String
        ' text must not be Nothing, since StartsWith is called on it. The RichTextBox parses the
        ' RTF, and its Text property returns the content without formatting codes.
        If Not text.StartsWith("{\rtf") Then Return text
        Using rtb As New RichTextBox
            rtb.Rtf = text
            Return rtb.Text
        End Using
    End Function

    Public Function ApplicationPath() As String
        ' Trailing separators are trimmed, so callers add their own separator before appending a
        ' file name.
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
    End Function
End Module
