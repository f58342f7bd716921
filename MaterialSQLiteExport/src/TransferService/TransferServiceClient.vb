Namespace TransferService

    ''' <summary>
    ''' Client of the transfer service: each call goes to the channel of the endpoint named in the
    ''' application configuration.
    ''' </summary>
    Public Class TransferServiceClient
        Inherits System.ServiceModel.ClientBase(Of ITransferService)
        Implements ITransferService

        ''' <summary>
        ''' Binding and contract settings come from the endpoint named in configuration, while
        ''' remoteAddress replaces the address configured there, so one configured endpoint can be
        ''' pointed at different servers. An unknown configuration name or an address that is not a
        ''' valid URI already throws here.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' No channel exists yet after this call; ClientBase creates it on the first access to
            ' Channel, and the first operation call opens it.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Every member below only forwards to Channel, so timeouts, message size limits and faults
        ''' are decided by the configured binding. Once a call faults the channel, further calls on
        ''' this instance throw, and a new client has to be built.
        ''' </summary>
        Public Function DownloadFile(ByVal request As Material_SQLite_Export.TransferService.DownloadRequest) As Material_SQLite_Export.TransferService.RemoteFileInfo Implements ITransferService.DownloadFile
            Return MyBase.Channel.DownloadFile(request)
        End Function

        ''' <summary>
        ''' Each Async member returns the channel's task without awaiting or wrapping it, so a
        ''' service fault shows up where the caller awaits that task rather than inside this class.
        ''' </summary>
        Public Function DownloadFileAsync(ByVal request As Material_SQLite_Export.TransferService.DownloadRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.RemoteFileInfo) Implements ITransferService.DownloadFileAsync
            Return MyBase.Channel.DownloadFileAsync(request)
        End Function

        ''' <summary>
        ''' Takes only a file name and returns a bare stream instead of the RemoteFileInfo wrapper
        ''' that DownloadFile returns. The caller owns the stream and should dispose of it once it
        ''' has been read.
        ''' </summary>
        Public Function DownloadFile2(ByVal filename As String) As System.IO.Stream Implements ITransferService.DownloadFile2
            Return MyBase.Channel.DownloadFile2(filename)
        End Function

        ''' <summary>
        ''' The stream from the completed task belongs to the caller in the same way as the one from
        ''' DownloadFile2.
        ''' </summary>
        Public Function DownloadFile2Async(ByVal filename As String) As System.Threading.Tasks.Task(Of System.IO.Stream) Implements ITransferService.DownloadFile2Async
            Return MyBase.Channel.DownloadFile2Async(filename)
        End Function

        ''' <summary>
        ''' The request type is RemoteFileInfo, the same type DownloadFile returns, so an upload
        ''' request has the same shape as a download reply.
        ''' </summary>
        Public Function UploadFile(ByVal request As Material_SQLite_Export.TransferService.RemoteFileInfo) As Material_SQLite_Export.TransferService.UploadFileResponse Implements ITransferService.UploadFile
            Return MyBase.Channel.UploadFile(request)
        End Function

        Public Function UploadFileAsync(ByVal request As Material_SQLite_Export.TransferService.RemoteFileInfo) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.UploadFileResponse) Implements ITransferService.UploadFileAsync
            Return MyBase.Channel.UploadFileAsync(request)
        End Function

        ''' <summary>
        ''' AuftragRequest is shared by five operations here: both transfer directions,
        ''' GetAuftraegeFirma, SetFirmaAuftragAbgeholtOK and AuftragStornoFromServerToFirma. All of
        ''' them except GetAuftraegeFirma answer with AuftragResponse.
        ''' </summary>
        Public Function AuftragFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse Implements ITransferService.AuftragFromFirmaToServer
            Return MyBase.Channel.AuftragFromFirmaToServer(request)
        End Function

        Public Function AuftragFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse) Implements ITransferService.AuftragFromFirmaToServerAsync
            Return MyBase.Channel.AuftragFromFirmaToServerAsync(request)
        End Function

        ''' <summary>
        ''' The request and response types match AuftragFromFirmaToServer exactly, so only the
        ''' method called decides the direction, not anything in the request.
        ''' </summary>
        Public Function AuftragFromServerToFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse Implements ITransferService.AuftragFromServerToFirma
            Return MyBase.Channel.AuftragFromServerToFirma(request)
        End Function

        Public Function AuftragFromServerToFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse) Implements ITransferService.AuftragFromServerToFirmaAsync
            Return MyBase.Channel.AuftragFromServerToFirmaAsync(request)
        End Function

        ''' <summary>
        ''' Unlike the other AuftragRequest operations, this returns the list type
        ''' Firma_AuftragsListeResponse.
        ''' </summary>
        Public Function GetAuftraegeFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.Firma_AuftragsListeResponse Implements ITransferService.GetAuftraegeFirma
            Return MyBase.Channel.GetAuftraegeFirma(request)
        End Function

        Public Function GetAuftraegeFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.Firma_AuftragsListeResponse) Implements ITransferService.GetAuftraegeFirmaAsync
            Return MyBase.Channel.GetAuftraegeFirmaAsync(request)
        End Function

        ''' <summary>
        ''' Shares request and response types with the transfer calls, so the operation that runs
        ''' depends only on which method is called.
        ''' </summary>
        Public Function SetFirmaAuftragAbgeholtOK(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse Implements ITransferService.SetFirmaAuftragAbgeholtOK
            Return MyBase.Channel.SetFirmaAuftragAbgeholtOK(request)
        End Function

        Public Function SetFirmaAuftragAbgeholtOKAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse) Implements ITransferService.SetFirmaAuftragAbgeholtOKAsync
            Return MyBase.Channel.SetFirmaAuftragAbgeholtOKAsync(request)
        End Function

        ''' <summary>
        ''' DokumentRequest is shared by four operations that follow the same pattern as the Auftrag
        ''' group: two transfer directions, GetDokumenteFirma and SetFirmaDokumentAbgeholtOK.
        ''' </summary>
        Public Function DokumentFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.DokumentResponse Implements ITransferService.DokumentFromFirmaToServer
            Return MyBase.Channel.DokumentFromFirmaToServer(request)
        End Function

        Public Function DokumentFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.DokumentResponse) Implements ITransferService.DokumentFromFirmaToServerAsync
            Return MyBase.Channel.DokumentFromFirmaToServerAsync(request)
        End Function

        Public Function DokumentFromServerToFirma(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.DokumentResponse Implements ITransferService.DokumentFromServerToFirma
            Return MyBase.Channel.DokumentFromServerToFirma(request)
        End Function

        Public Function DokumentFromServerToFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.DokumentResponse) Implements ITransferService.DokumentFromServerToFirmaAsync
            Return MyBase.Channel.DokumentFromServerToFirmaAsync(request)
        End Function

        ''' <summary>
        ''' Returns Firma_DokumenteListeResponse, while the other three DokumentRequest operations
        ''' return DokumentResponse.
        ''' </summary>
        Public Function GetDokumenteFirma(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.Firma_DokumenteListeResponse Implements ITransferService.GetDokumenteFirma
            Return MyBase.Channel.GetDokumenteFirma(request)
        End Function

        Public Function GetDokumenteFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.Firma_DokumenteListeResponse) Implements ITransferService.GetDokumenteFirmaAsync
            Return MyBase.Channel.GetDokumenteFirmaAsync(request)
        End Function

        Public Function SetFirmaDokumentAbgeholtOK(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.DokumentResponse Implements ITransferService.SetFirmaDokumentAbgeholtOK
            Return MyBase.Channel.SetFirmaDokumentAbgeholtOK(request)
        End Function

        Public Function SetFirmaDokumentAbgeholtOKAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.DokumentResponse) Implements ITransferService.SetFirmaDokumentAbgeholtOKAsync
            Return MyBase.Channel.SetFirmaDokumentAbgeholtOKAsync(request)
        End Function

        ''' <summary>
        ''' StammRequest and StammResponse are also used by DeleteStammMitarbBueros, so a request
        ''' built for one of these two calls type-checks for the other.
        ''' </summary>
        Public Function StammFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As Material_SQLite_Export.TransferService.StammResponse Implements ITransferService.StammFromFirmaToServer
            Return MyBase.Channel.StammFromFirmaToServer(request)
        End Function

        Public Function StammFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.StammResponse) Implements ITransferService.StammFromFirmaToServerAsync
            Return MyBase.Channel.StammFromFirmaToServerAsync(request)
        End Function

        ''' <summary>
        ''' Status has only this firma-to-server direction among these operations; there is no
        ''' server-to-firma counterpart.
        ''' </summary>
        Public Function StatusFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.StatusRequest) As Material_SQLite_Export.TransferService.StatusResponse Implements ITransferService.StatusFromFirmaToServer
            Return MyBase.Channel.StatusFromFirmaToServer(request)
        End Function

        Public Function StatusFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.StatusRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.StatusResponse) Implements ITransferService.StatusFromFirmaToServerAsync
            Return MyBase.Channel.StatusFromFirmaToServerAsync(request)
        End Function

        ''' <summary>
        ''' Uses its own AuftragNrChangeRequest rather than AuftragRequest, so this call cannot be
        ''' made with a request built for the other Auftrag operations.
        ''' </summary>
        Public Function SetNewAuftragNrFromFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragNrChangeRequest) As Material_SQLite_Export.TransferService.AuftragNrChangeResponse Implements ITransferService.SetNewAuftragNrFromFirma
            Return MyBase.Channel.SetNewAuftragNrFromFirma(request)
        End Function

        Public Function SetNewAuftragNrFromFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragNrChangeRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragNrChangeResponse) Implements ITransferService.SetNewAuftragNrFromFirmaAsync
            Return MyBase.Channel.SetNewAuftragNrFromFirmaAsync(request)
        End Function

        ''' <summary>
        ''' EinstRequest and EinstResponse belong to this pair of methods alone.
        ''' </summary>
        Public Function SetEinstData(ByVal request As Material_SQLite_Export.TransferService.EinstRequest) As Material_SQLite_Export.TransferService.EinstResponse Implements ITransferService.SetEinstData
            Return MyBase.Channel.SetEinstData(request)
        End Function

        Public Function SetEinstDataAsync(ByVal request As Material_SQLite_Export.TransferService.EinstRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.EinstResponse) Implements ITransferService.SetEinstDataAsync
            Return MyBase.Channel.SetEinstDataAsync(request)
        End Function

        ''' <summary>
        ''' LizRequest and LizResponse are used by this pair of methods only.
        ''' </summary>
        Public Function GetAnzLiz(ByVal request As Material_SQLite_Export.TransferService.LizRequest) As Material_SQLite_Export.TransferService.LizResponse Implements ITransferService.GetAnzLiz
            Return MyBase.Channel.GetAnzLiz(request)
        End Function

        Public Function GetAnzLizAsync(ByVal request As Material_SQLite_Export.TransferService.LizRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.LizResponse) Implements ITransferService.GetAnzLizAsync
            Return MyBase.Channel.GetAnzLizAsync(request)
        End Function

        ''' <summary>
        ''' Takes the same StammRequest as StammFromFirmaToServer, so the request type alone does
        ''' not tell the two operations apart; the caller has to pick the right method.
        ''' </summary>
        Public Function DeleteStammMitarbBueros(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As Material_SQLite_Export.TransferService.StammResponse Implements ITransferService.DeleteStammMitarbBueros
            Return MyBase.Channel.DeleteStammMitarbBueros(request)
        End Function

        Public Function DeleteStammMitarbBuerosAsync(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.StammResponse) Implements ITransferService.DeleteStammMitarbBuerosAsync
            Return MyBase.Channel.DeleteStammMitarbBuerosAsync(request)
        End Function

        ''' <summary>
        ''' The fifth AuftragRequest operation, answering with AuftragResponse like the two transfer
        ''' directions.
        ''' </summary>
        Public Function AuftragStornoFromServerToFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse Implements ITransferService.AuftragStornoFromServerToFirma
            Return MyBase.Channel.AuftragStornoFromServerToFirma(request)
        End Function

        ''' <summary>
        ''' As with every Async member here, no CancellationToken is taken, so a pending call ends
        ''' only through the binding's timeouts or by aborting the client.
        ''' </summary>
        Public Function AuftragStornoFromServerToFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse) Implements ITransferService.AuftragStornoFromServerToFirmaAsync
            Return MyBase.Channel.AuftragStornoFromServerToFirmaAsync(request)
        End Function
    End Class

End Namespace
