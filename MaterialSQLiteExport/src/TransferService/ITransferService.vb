' Declares the WCF service contract for the transfer service. Each remote operation appears twice:
' once as a blocking method and once as a Task-returning Async method bound to the same SOAP
' action, so callers may use either style and the server sees no difference. The operations move
' whole files in both directions. They also pass Auftrag, Dokument, Stamm, Status, Einst and Liz
' data between the Firma side and the server, and mark fetched items as collected. A WCF channel
' or proxy built on this interface does the messaging, and the interface itself holds no state.
Option Strict On
Option Explicit On


Namespace TransferService
    
    ''' <summary>
    ''' WCF binds this interface to an endpoint only when the endpoint's contract setting in the
    ''' application configuration carries the ConfigurationName. Renaming one without the other
    ''' makes channel creation fail to find the endpoint. Every Action and ReplyAction string below
    ''' is matched against the service's own contract at dispatch, so each must stay identical to
    ''' the server side.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="TransferService.ITransferService")>  _
    Public Interface ITransferService
        
        ''' <summary>
        ''' DownloadFile sends a DownloadRequest and gets back a RemoteFileInfo. UploadFile sends
        ''' that same message type the other way, so one shape describes a file in both directions.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DownloadFile", ReplyAction:="http://tempuri.org/ITransferService/DownloadFileResponse")>  _
        Function DownloadFile(ByVal request As Material_SQLite_Export.TransferService.DownloadRequest) As Material_SQLite_Export.TransferService.RemoteFileInfo
        
        ''' <summary>
        ''' Shares DownloadFile's Action and ReplyAction, so WCF treats both as one operation. The
        ''' Task completes with the RemoteFileInfo the blocking call would return, and service
        ''' faults surface as exceptions when it is awaited.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DownloadFile", ReplyAction:="http://tempuri.org/ITransferService/DownloadFileResponse")>  _
        Function DownloadFileAsync(ByVal request As Material_SQLite_Export.TransferService.DownloadRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.RemoteFileInfo)
        
        ''' <summary>
        ''' DownloadFile2 takes only a file name and returns a raw Stream that WCF fills from the
        ''' message body. The caller reads it and should close it when done.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DownloadFile2", ReplyAction:="http://tempuri.org/ITransferService/DownloadFile2Response")>  _
        Function DownloadFile2(ByVal filename As String) As System.IO.Stream
        
        ''' <summary>
        ''' Async form of DownloadFile2. Awaiting it yields the Stream, which the caller still reads
        ''' and closes afterwards.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DownloadFile2", ReplyAction:="http://tempuri.org/ITransferService/DownloadFile2Response")>  _
        Function DownloadFile2Async(ByVal filename As String) As System.Threading.Tasks.Task(Of System.IO.Stream)
        
        ''' <summary>
        ''' UploadFile sends a RemoteFileInfo and receives an UploadFileResponse. It is the inverse
        ''' of DownloadFile and reuses its message type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/UploadFile", ReplyAction:="http://tempuri.org/ITransferService/UploadFileResponse")>  _
        Function UploadFile(ByVal request As Material_SQLite_Export.TransferService.RemoteFileInfo) As Material_SQLite_Export.TransferService.UploadFileResponse
        
        ''' <summary>
        ''' Same action pair as UploadFile, so either form reaches the same server operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/UploadFile", ReplyAction:="http://tempuri.org/ITransferService/UploadFileResponse")>  _
        Function UploadFileAsync(ByVal request As Material_SQLite_Export.TransferService.RemoteFileInfo) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.UploadFileResponse)
        
        ''' <summary>
        ''' AuftragFromFirmaToServer and AuftragFromServerToFirma both take an AuftragRequest and
        ''' return an AuftragResponse. Only the action string tells the server which operation is
        ''' meant, so swapping the two attributes would send each call to the other operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/AuftragFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/AuftragFromFirmaToServerResponse")>  _
        Function AuftragFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse
        
        ''' <summary>
        ''' Async twin of AuftragFromFirmaToServer, bound to the identical action and reply action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/AuftragFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/AuftragFromFirmaToServerResponse")>  _
        Function AuftragFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse)
        
        ''' <summary>
        ''' Uses the same request and response types as the opposite direction, so code handling
        ''' AuftragResponse serves both.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/AuftragFromServerToFirma", ReplyAction:="http://tempuri.org/ITransferService/AuftragFromServerToFirmaResponse")>  _
        Function AuftragFromServerToFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse
        
        ''' <summary>
        ''' Async twin of AuftragFromServerToFirma, sharing its action strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/AuftragFromServerToFirma", ReplyAction:="http://tempuri.org/ITransferService/AuftragFromServerToFirmaResponse")>  _
        Function AuftragFromServerToFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse)
        
        ''' <summary>
        ''' GetAuftraegeFirma is the only operation on AuftragRequest whose reply is not an
        ''' AuftragResponse; it returns a Firma_AuftragsListeResponse instead.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/GetAuftraegeFirma", ReplyAction:="http://tempuri.org/ITransferService/GetAuftraegeFirmaResponse")>  _
        Function GetAuftraegeFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.Firma_AuftragsListeResponse
        
        ''' <summary>
        ''' Awaiting this yields the same Firma_AuftragsListeResponse as the blocking call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/GetAuftraegeFirma", ReplyAction:="http://tempuri.org/ITransferService/GetAuftraegeFirmaResponse")>  _
        Function GetAuftraegeFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.Firma_AuftragsListeResponse)
        
        ''' <summary>
        ''' SetFirmaAuftragAbgeholtOK takes the same request type as the list call and answers with
        ''' a plain AuftragResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetFirmaAuftragAbgeholtOK", ReplyAction:="http://tempuri.org/ITransferService/SetFirmaAuftragAbgeholtOKResponse")>  _
        Function SetFirmaAuftragAbgeholtOK(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse
        
        ''' <summary>
        ''' Async twin with identical action strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetFirmaAuftragAbgeholtOK", ReplyAction:="http://tempuri.org/ITransferService/SetFirmaAuftragAbgeholtOKResponse")>  _
        Function SetFirmaAuftragAbgeholtOKAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse)
        
        ''' <summary>
        ''' The Dokument operations mirror the Auftrag ones one for one: two transfer directions, a
        ''' list call and a collected flag, all on DokumentRequest.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DokumentFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/DokumentFromFirmaToServerResponse")>  _
        Function DokumentFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.DokumentResponse
        
        ''' <summary>
        ''' Async twin of DokumentFromFirmaToServer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DokumentFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/DokumentFromFirmaToServerResponse")>  _
        Function DokumentFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.DokumentResponse)
        
        ''' <summary>
        ''' As with the Auftrag pair, only the action string separates this direction from
        ''' DokumentFromFirmaToServer, whose request and response types it shares.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DokumentFromServerToFirma", ReplyAction:="http://tempuri.org/ITransferService/DokumentFromServerToFirmaResponse")>  _
        Function DokumentFromServerToFirma(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.DokumentResponse
        
        ''' <summary>
        ''' Async twin of DokumentFromServerToFirma.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DokumentFromServerToFirma", ReplyAction:="http://tempuri.org/ITransferService/DokumentFromServerToFirmaResponse")>  _
        Function DokumentFromServerToFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.DokumentResponse)
        
        ''' <summary>
        ''' GetDokumenteFirma is the only Dokument operation that returns a list type,
        ''' Firma_DokumenteListeResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/GetDokumenteFirma", ReplyAction:="http://tempuri.org/ITransferService/GetDokumenteFirmaResponse")>  _
        Function GetDokumenteFirma(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.Firma_DokumenteListeResponse
        
        ''' <summary>
        ''' Awaiting this yields the Firma_DokumenteListeResponse of the blocking call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/GetDokumenteFirma", ReplyAction:="http://tempuri.org/ITransferService/GetDokumenteFirmaResponse")>  _
        Function GetDokumenteFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.Firma_DokumenteListeResponse)
        
        ''' <summary>
        ''' Returns the plain DokumentResponse, the same type as the two transfer calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetFirmaDokumentAbgeholtOK", ReplyAction:="http://tempuri.org/ITransferService/SetFirmaDokumentAbgeholtOKResponse")>  _
        Function SetFirmaDokumentAbgeholtOK(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As Material_SQLite_Export.TransferService.DokumentResponse
        
        ''' <summary>
        ''' Async twin of SetFirmaDokumentAbgeholtOK.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetFirmaDokumentAbgeholtOK", ReplyAction:="http://tempuri.org/ITransferService/SetFirmaDokumentAbgeholtOKResponse")>  _
        Function SetFirmaDokumentAbgeholtOKAsync(ByVal request As Material_SQLite_Export.TransferService.DokumentRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.DokumentResponse)
        
        ''' <summary>
        ''' StammFromFirmaToServer shares StammRequest and StammResponse with
        ''' DeleteStammMitarbBueros. A request built for one therefore has the shape the other
        ''' expects, and only the action decides which runs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/StammFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/StammFromFirmaToServerResponse")>  _
        Function StammFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As Material_SQLite_Export.TransferService.StammResponse
        
        ''' <summary>
        ''' Async twin of StammFromFirmaToServer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/StammFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/StammFromFirmaToServerResponse")>  _
        Function StammFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.StammResponse)
        
        ''' <summary>
        ''' StatusRequest and StatusResponse are used by this operation alone within the contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/StatusFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/StatusFromFirmaToServerResponse")>  _
        Function StatusFromFirmaToServer(ByVal request As Material_SQLite_Export.TransferService.StatusRequest) As Material_SQLite_Export.TransferService.StatusResponse
        
        ''' <summary>
        ''' Async twin of StatusFromFirmaToServer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/StatusFromFirmaToServer", ReplyAction:="http://tempuri.org/ITransferService/StatusFromFirmaToServerResponse")>  _
        Function StatusFromFirmaToServerAsync(ByVal request As Material_SQLite_Export.TransferService.StatusRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.StatusResponse)
        
        ''' <summary>
        ''' SetNewAuftragNrFromFirma has its own message types, AuftragNrChangeRequest and
        ''' AuftragNrChangeResponse, separate from the AuftragRequest operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetNewAuftragNrFromFirma", ReplyAction:="http://tempuri.org/ITransferService/SetNewAuftragNrFromFirmaResponse")>  _
        Function SetNewAuftragNrFromFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragNrChangeRequest) As Material_SQLite_Export.TransferService.AuftragNrChangeResponse
        
        ''' <summary>
        ''' Async twin of SetNewAuftragNrFromFirma.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetNewAuftragNrFromFirma", ReplyAction:="http://tempuri.org/ITransferService/SetNewAuftragNrFromFirmaResponse")>  _
        Function SetNewAuftragNrFromFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragNrChangeRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragNrChangeResponse)
        
        ''' <summary>
        ''' EinstRequest and EinstResponse appear only in this operation pair.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetEinstData", ReplyAction:="http://tempuri.org/ITransferService/SetEinstDataResponse")>  _
        Function SetEinstData(ByVal request As Material_SQLite_Export.TransferService.EinstRequest) As Material_SQLite_Export.TransferService.EinstResponse
        
        ''' <summary>
        ''' Async twin of SetEinstData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/SetEinstData", ReplyAction:="http://tempuri.org/ITransferService/SetEinstDataResponse")>  _
        Function SetEinstDataAsync(ByVal request As Material_SQLite_Export.TransferService.EinstRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.EinstResponse)
        
        ''' <summary>
        ''' GetAnzLiz is the only operation on LizRequest and LizResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/GetAnzLiz", ReplyAction:="http://tempuri.org/ITransferService/GetAnzLizResponse")>  _
        Function GetAnzLiz(ByVal request As Material_SQLite_Export.TransferService.LizRequest) As Material_SQLite_Export.TransferService.LizResponse
        
        ''' <summary>
        ''' Async twin of GetAnzLiz.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/GetAnzLiz", ReplyAction:="http://tempuri.org/ITransferService/GetAnzLizResponse")>  _
        Function GetAnzLizAsync(ByVal request As Material_SQLite_Export.TransferService.LizRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.LizResponse)
        
        ''' <summary>
        ''' Reuses the Stamm message types of StammFromFirmaToServer under a different action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DeleteStammMitarbBueros", ReplyAction:="http://tempuri.org/ITransferService/DeleteStammMitarbBuerosResponse")>  _
        Function DeleteStammMitarbBueros(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As Material_SQLite_Export.TransferService.StammResponse
        
        ''' <summary>
        ''' Async twin of DeleteStammMitarbBueros.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/DeleteStammMitarbBueros", ReplyAction:="http://tempuri.org/ITransferService/DeleteStammMitarbBuerosResponse")>  _
        Function DeleteStammMitarbBuerosAsync(ByVal request As Material_SQLite_Export.TransferService.StammRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.StammResponse)
        
        ''' <summary>
        ''' AuftragStornoFromServerToFirma is the fifth operation on AuftragRequest and, like most
        ''' of them, answers with an AuftragResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/AuftragStornoFromServerToFirma", ReplyAction:="http://tempuri.org/ITransferService/AuftragStornoFromServerToFirmaResponse")>  _
        Function AuftragStornoFromServerToFirma(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As Material_SQLite_Export.TransferService.AuftragResponse
        
        ''' <summary>
        ''' Async twin of AuftragStornoFromServerToFirma.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ITransferService/AuftragStornoFromServerToFirma", ReplyAction:="http://tempuri.org/ITransferService/AuftragStornoFromServerToFirmaResponse")>  _
        Function AuftragStornoFromServerToFirmaAsync(ByVal request As Material_SQLite_Export.TransferService.AuftragRequest) As System.Threading.Tasks.Task(Of Material_SQLite_Export.TransferService.AuftragResponse)
        
    End Interface
    
End Namespace
