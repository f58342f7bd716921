namespace Material_SQLite_Export.TransferService
{
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="AuftragRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class AuftragRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string AuftragNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string Daten;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string MitarbeiterNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string PW;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public string Status;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public string StatusU;
        
        public AuftragRequest()
        {
        }
        
        public AuftragRequest(string AuftragNr, string Daten, string FirmaNr, string MitarbeiterNr, string PW, string Status, string StatusU)
        {
            this.AuftragNr = AuftragNr;
            this.Daten = Daten;
            this.FirmaNr = FirmaNr;
            this.MitarbeiterNr = MitarbeiterNr;
            this.PW = PW;
            this.Status = Status;
            this.StatusU = StatusU;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="AuftragResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class AuftragResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string AuftragNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string Daten;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public long MitarbeiterNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public string Status;
        
        public AuftragResponse()
        {
        }
        
        public AuftragResponse(string AuftragNr, string Daten, long ErrorNr, string ErrorText, string FirmaNr, long MitarbeiterNr, string Status)
        {
            this.AuftragNr = AuftragNr;
            this.Daten = Daten;
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
            this.MitarbeiterNr = MitarbeiterNr;
            this.Status = Status;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="Firma_AuftragsListeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class Firma_AuftragsListeResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string[] List;
        
        public Firma_AuftragsListeResponse()
        {
        }
        
        public Firma_AuftragsListeResponse(long ErrorNr, string ErrorText, string FirmaNr, string[] List)
        {
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
            this.List = List;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DokumentRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class DokumentRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string AuftragNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string DateiNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string Daten;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string MitarbeiterNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public string PW;
        
        public DokumentRequest()
        {
        }
        
        public DokumentRequest(string AuftragNr, string DateiNr, string Daten, string FirmaNr, string MitarbeiterNr, string PW)
        {
            this.AuftragNr = AuftragNr;
            this.DateiNr = DateiNr;
            this.Daten = Daten;
            this.FirmaNr = FirmaNr;
            this.MitarbeiterNr = MitarbeiterNr;
            this.PW = PW;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DokumentResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class DokumentResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string AuftragNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string DateiNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string Daten;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public long MitarbeiterNr;
        
        public DokumentResponse()
        {
        }
        
        public DokumentResponse(string AuftragNr, string DateiNr, string Daten, long ErrorNr, string ErrorText, string FirmaNr, long MitarbeiterNr)
        {
            this.AuftragNr = AuftragNr;
            this.DateiNr = DateiNr;
            this.Daten = Daten;
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
            this.MitarbeiterNr = MitarbeiterNr;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="Firma_DokumenteListeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class Firma_DokumenteListeResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string[] List;
        
        public Firma_DokumenteListeResponse()
        {
        }
        
        public Firma_DokumenteListeResponse(long ErrorNr, string ErrorText, string FirmaNr, string[] List)
        {
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
            this.List = List;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="StammRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class StammRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool AlleMitarbeiter;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string Daten;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string Filter;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string FirmaPW;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public string MitarbeiterNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public string Tabelle;
        
        public StammRequest()
        {
        }
        
        public StammRequest(bool AlleMitarbeiter, string Daten, string Filter, string FirmaNr, string FirmaPW, string MitarbeiterNr, string Tabelle)
        {
            this.AlleMitarbeiter = AlleMitarbeiter;
            this.Daten = Daten;
            this.Filter = Filter;
            this.FirmaNr = FirmaNr;
            this.FirmaPW = FirmaPW;
            this.MitarbeiterNr = MitarbeiterNr;
            this.Tabelle = Tabelle;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="StammResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class StammResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string Tabelle;
        
        public StammResponse()
        {
        }
        
        public StammResponse(long ErrorNr, string ErrorText, string FirmaNr, string Tabelle)
        {
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
            this.Tabelle = Tabelle;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="StatusRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class StatusRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string FirmaPW;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string Status;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string StatusFolge;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string StatusU;
        
        public StatusRequest()
        {
        }
        
        public StatusRequest(string FirmaNr, string FirmaPW, string Status, string StatusFolge, string StatusU)
        {
            this.FirmaNr = FirmaNr;
            this.FirmaPW = FirmaPW;
            this.Status = Status;
            this.StatusFolge = StatusFolge;
            this.StatusU = StatusU;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="StatusResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class StatusResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaNr;
        
        public StatusResponse()
        {
        }
        
        public StatusResponse(long ErrorNr, string ErrorText, string FirmaNr)
        {
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="AuftragNrChangeRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class AuftragNrChangeRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string AuftragNrNew;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string AuftragNrOld;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string MitarbeiterNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string PW;
        
        public AuftragNrChangeRequest()
        {
        }
        
        public AuftragNrChangeRequest(string AuftragNrNew, string AuftragNrOld, string FirmaNr, string MitarbeiterNr, string PW)
        {
            this.AuftragNrNew = AuftragNrNew;
            this.AuftragNrOld = AuftragNrOld;
            this.FirmaNr = FirmaNr;
            this.MitarbeiterNr = MitarbeiterNr;
            this.PW = PW;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="AuftragNrChangeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class AuftragNrChangeResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string AuftragNrNew;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string AuftragNrOld;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public string MitarbeiterNr;
        
        public AuftragNrChangeResponse()
        {
        }
        
        public AuftragNrChangeResponse(string AuftragNrNew, string AuftragNrOld, long ErrorNr, string ErrorText, string FirmaNr, string MitarbeiterNr)
        {
            this.AuftragNrNew = AuftragNrNew;
            this.AuftragNrOld = AuftragNrOld;
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
            this.MitarbeiterNr = MitarbeiterNr;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EinstRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EinstRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string Daten;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaPW;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string Tabelle;
        
        public EinstRequest()
        {
        }
        
        public EinstRequest(string Daten, string FirmaNr, string FirmaPW, string Tabelle)
        {
            this.Daten = Daten;
            this.FirmaNr = FirmaNr;
            this.FirmaPW = FirmaPW;
            this.Tabelle = Tabelle;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="EinstResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class EinstResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string Tabelle;
        
        public EinstResponse()
        {
        }
        
        public EinstResponse(long ErrorNr, string ErrorText, string FirmaNr, string Tabelle)
        {
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
            this.Tabelle = Tabelle;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="LizRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class LizRequest
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string FirmaNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string FirmaPW;
        
        public LizRequest()
        {
        }
        
        public LizRequest(string FirmaNr, string FirmaPW)
        {
            this.FirmaNr = FirmaNr;
            this.FirmaPW = FirmaPW;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="LizResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class LizResponse
    {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long AnzLiz;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public long ErrorNr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string ErrorText;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string FirmaNr;
        
        public LizResponse()
        {
        }
        
        public LizResponse(long AnzLiz, long ErrorNr, string ErrorText, string FirmaNr)
        {
            this.AnzLiz = AnzLiz;
            this.ErrorNr = ErrorNr;
            this.ErrorText = ErrorText;
            this.FirmaNr = FirmaNr;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DownloadRequest", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class DownloadRequest
    {
        
        public DownloadRequest()
        {
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RemoteFileInfo", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RemoteFileInfo
    {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public string ArtikelAbw;
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public string FileName;
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public string Info;
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public long Length;
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public string Name;
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public string PW;
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public string User;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public System.IO.Stream FileByteStream;
        
        public RemoteFileInfo()
        {
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UploadFileResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class UploadFileResponse
    {
        
        public UploadFileResponse()
        {
        }
    }
}
