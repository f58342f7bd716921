''' <summary>
''' Holds the settings object, the web-service log, connection strings and two sets of progress
''' fields that the export code updates as it runs. Errors are written to Error.txt in the
''' application folder by either WriteErrorLog overload. The log is rotated once it passes 2 MiB.
''' </summary>
Module modGlobals
    ''' <summary>
    ''' The export reads its paths, filter and web-service address and credentials from this object.
    ''' </summary>
    Public cEinst As New Einst
    ''' <summary>
    ''' The export functions send each caught exception here as well as to Error.txt.
    ''' </summary>
    Public cWSLog As New Ws_Log
    Public connection_string As String = ""
    Public connection_string_PN_SQL As String = ""

    ''' <summary>
    ''' Value starts at 0, and the customer stage rescales Max to the customer count before the
    ''' export restores it to 5.
    ''' </summary>
    Public ProBar1_Text As String = String.Empty
    Public ProBar1_Value As Integer = 0
    Public ProBar1_Max As Integer = 0

    ''' <summary>
    ''' ProBar1 tracks the export stages and customers, ProBar2 the steps inside the current stage.
    ''' </summary>
    Public ProBar2_Text As String = String.Empty
    Public ProBar2_Value As Integer = 0
    Public ProBar2_Max As Integer = 0

    ''' <summary>
    ''' Every exception, whether from renaming or from writing, is caught here and not rethrown, so
    ''' logging never reaches the caller's own catch block.
    ''' </summary>
    Public Sub WriteErrorLog(ErrorMessage As String)
        Try

            Dim sPath = ApplicationPath() & "\Error.txt"

            If sPath <> "" Then
                Dim fInfo As New IO.FileInfo(sPath)
                If fInfo.Exists = True Then
                    ' The limit is 2097152 bytes (2 × 1024 × 1024 = 2 MiB). A larger log is
                    ' renamed to "yyyy-MM-dd_HHmmss_Error.txt" and a new one is started.
                    If fInfo.Length > 2097152 Then
                        ' The timestamp prefix keeps older logs apart in the same folder, so the
                        ' path written to next is always the plain Error.txt.
                        Dim NewFileName As String = fInfo.DirectoryName & "\" & Format(Now(), "yyyy-MM-dd_HHmmss") & "_" & fInfo.Name
                        fInfo.MoveTo(NewFileName)
                    End If
                End If
                Dim fs As New IO.FileStream(sPath, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                Dim sw As New IO.StreamWriter(fs)
                ' OpenOrCreate starts at offset 0, so without this seek new entries would
                ' overwrite the start of the log.
                sw.BaseStream.Seek(0, IO.SeekOrigin.End)
                ' An entry is a blank line, the current time, the message and a dashed separator.
                sw.WriteLine()
                sw.Write(Now)
                sw.Write(" " & ErrorMessage & vbNewLine & "-------------------------------------------------" & _
                "--------------------------------------------------------------------------------")
                sw.Close()
                fs.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same path, rotation rule and entry layout as the one-argument overload, and writes
    ''' only ErrorMessage.
    ''' </summary>
    Public Sub WriteErrorLog(ByVal e As Exception, ByVal ErrorMessage As String)
        Try


            Dim sPath = ApplicationPath() & "\Error.txt"

            If sPath <> "" Then
                Dim fInfo As New IO.FileInfo(sPath)
                If fInfo.Exists = True Then
                    If fInfo.Length > 2097152 Then
                        Dim NewFileName As String = fInfo.DirectoryName & "\" & Format(Now(), "yyyy-MM-dd_HHmmss") & "_" & fInfo.Name
                        fInfo.MoveTo(NewFileName)
                    End If
                End If
                Dim fs As New IO.FileStream(sPath, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                Dim sw As New IO.StreamWriter(fs)
                sw.BaseStream.Seek(0, IO.SeekOrigin.End)
                sw.WriteLine()
                sw.Write(Now)
                sw.Write(" " & ErrorMessage & vbNewLine & "-------------------------------------------------" & _
                "--------------------------------------------------------------------------------")
                sw.Close()
                fs.Close()

            End If

        Catch ex As Exception

        End Try
    End Sub

End Module
