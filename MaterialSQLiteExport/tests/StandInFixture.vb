''' <summary>
''' Starts the transfer service stand-in (stubs/TransferService) for the tests of one collection and
''' collects what it prints.
''' </summary>
Public Class StandInFixture
    Implements IDisposable

    Public Const Url As String = "http://localhost:8734/TransferService"
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "standin_" & Guid.NewGuid.ToString)
    ''' <summary>
    ''' Written on the output-reader thread and read by WaitFor, so every access is under SyncLock
    ''' Output.
    ''' </summary>
    Private ReadOnly Output As New List(Of String)
    Private ReadOnly Proc As Process

    Public Sub New()
        Dim info As New ProcessStartInfo("mono", String.Join(" ", "TransferService.exe", Url, Folder, "export", "export"))
        info.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Proc = Process.Start(info)
        ' A null Data marks the end of the stream, so it is not stored.
        AddHandler Proc.OutputDataReceived, Sub(sender, e)
                                                 SyncLock Output
                                                     If e.Data IsNot Nothing Then Output.Add(e.Data)
                                                 End SyncLock
                                             End Sub
        Proc.BeginOutputReadLine()
        WaitFor("Listening")
    End Sub

    ''' <summary>
    ''' The first line the stand-in printed that holds text, waiting up to 20 seconds for it.
    ''' </summary>
    Public Function WaitFor(text As String) As String
        ' There are 200 polls of 100 ms each, 20 seconds in all. The lock is released before
        ' sleeping so the reader can keep adding lines. The search always starts from the first
        ' line, so an earlier match is returned again.
        For i = 1 To 200
            SyncLock Output
                Dim line = Output.FirstOrDefault(Function(l) l.Contains(text))
                If line IsNot Nothing Then Return line
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
        Throw New TimeoutException("The stand-in did not print " & text)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Proc.Kill()
    End Sub
End Class

''' <summary>
''' xUnit creates one StandInFixture for all classes marked Collection("StandIn") and disposes it
''' after they finish.
''' </summary>
<CollectionDefinition("StandIn")>
Public Class StandInCollection
    Implements ICollectionFixture(Of StandInFixture)
End Class
