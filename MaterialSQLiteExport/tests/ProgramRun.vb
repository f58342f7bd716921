Public Module ProgramRun
    ''' <summary>
    ''' Runs the built program in a copy of its folder, with Einst.ini changed by the given settings,
    ''' and waits until it closes. Returns the folder.
    ''' </summary>
    Public Function RunProgram(settings As Dictionary(Of String, String)) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "program_" & Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(folder)
        For Each sFile In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            IO.File.Copy(sFile, IO.Path.Combine(folder, IO.Path.GetFileName(sFile)))
        Next
        Dim Ini As New IniFile(IO.Path.Combine(folder, "Einst.ini"))
        For Each setting In settings
            Ini.WriteValue("Einst", setting.Key, setting.Value)
        Next

        Dim info As New ProcessStartInfo("mono", "MaterialSQLiteExport.exe")
        info.WorkingDirectory = folder
        info.UseShellExecute = False
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using proc As Process = Process.Start(info)
            If Not proc.WaitForExit(120000) Then
                proc.Kill()
                Throw New TimeoutException("The program did not close.")
            End If
        End Using
        Return folder
    End Function
End Module
