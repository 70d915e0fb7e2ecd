namespace SFP.PortalService {
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ServiceEntryRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ServiceEntry", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.ServiceEntryRequestBody Body;
        
        public ServiceEntryRequest() {
        }
        
        public ServiceEntryRequest(SFP.PortalService.ServiceEntryRequestBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class UploadFileResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="UploadFileResponse", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.UploadFileResponseBody Body;
        
        public UploadFileResponse() {
        }
        
        public UploadFileResponse(SFP.PortalService.UploadFileResponseBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class UploadFileBRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="UploadFileB", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.UploadFileBRequestBody Body;
        
        public UploadFileBRequest() {
        }
        
        public UploadFileBRequest(SFP.PortalService.UploadFileBRequestBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class UploadFileBResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="UploadFileBResponse", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.UploadFileBResponseBody Body;
        
        public UploadFileBResponse() {
        }
        
        public UploadFileBResponse(SFP.PortalService.UploadFileBResponseBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class ServiceEntryRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string Data;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=1)]
        public int AcctNum;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string Login;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string Pwd;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string ClientPortalLink;
        
        public ServiceEntryRequestBody() {
        }
        
        public ServiceEntryRequestBody(string Data, int AcctNum, string Login, string Pwd, string ClientPortalLink) {
            this.Data = Data;
            this.AcctNum = AcctNum;
            this.Login = Login;
            this.Pwd = Pwd;
            this.ClientPortalLink = ClientPortalLink;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class UploadFileRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public byte[] f;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string fileName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string DomainName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string FilePath;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string LoginName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=5)]
        public string Pwd;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=6)]
        public string clientFolder;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public bool sendEmail;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order = 8)]
        public string Code;
        
        public UploadFileRequestBody() {
        }
        
        public UploadFileRequestBody(byte[] f, string fileName, string DomainName, string FilePath, string LoginName, string Pwd, string clientFolder, bool sendEmail, string Code) {
            this.f = f;
            this.fileName = fileName;
            this.DomainName = DomainName;
            this.FilePath = FilePath;
            this.LoginName = LoginName;
            this.Pwd = Pwd;
            this.clientFolder = clientFolder;
            this.sendEmail = sendEmail;
            this.Code = Code;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class UploadFileBRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public byte[] f;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string fileName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string DomainName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string FilePath;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string LoginName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=5)]
        public string Pwd;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=6)]
        public string clientFolder;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public bool sendEmail;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order = 8)]
        public string Code;
        
        public UploadFileBRequestBody() {
        }
        
        public UploadFileBRequestBody(byte[] f, string fileName, string DomainName, string FilePath, string LoginName, string Pwd, string clientFolder, bool sendEmail, string Code) {
            this.f = f;
            this.fileName = fileName;
            this.DomainName = DomainName;
            this.FilePath = FilePath;
            this.LoginName = LoginName;
            this.Pwd = Pwd;
            this.clientFolder = clientFolder;
            this.sendEmail = sendEmail;
            this.Code = Code;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class UploadFileResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string UploadFileResult;
        
        public UploadFileResponseBody() {
        }
        
        public UploadFileResponseBody(string UploadFileResult) {
            this.UploadFileResult = UploadFileResult;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class UploadFileBResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string UploadFileBResult;
        
        public UploadFileBResponseBody() {
        }
        
        public UploadFileBResponseBody(string UploadFileBResult) {
            this.UploadFileBResult = UploadFileBResult;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class UploadOrganizerRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public byte[] f;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string fileName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string DomainName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string FilePath;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string LoginName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=5)]
        public string Pwd;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=6)]
        public string clientFolder;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=7)]
        public bool sendEmail;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order = 8)]
        public string Code;
        
        public UploadOrganizerRequestBody() {
        }
        
        public UploadOrganizerRequestBody(byte[] f, string fileName, string DomainName, string FilePath, string LoginName, string Pwd, string clientFolder, bool sendEmail, string Code) {
            this.f = f;
            this.fileName = fileName;
            this.DomainName = DomainName;
            this.FilePath = FilePath;
            this.LoginName = LoginName;
            this.Pwd = Pwd;
            this.clientFolder = clientFolder;
            this.sendEmail = sendEmail;
            this.Code = Code;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class DownloadFileARequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="DownloadFileA", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.DownloadFileARequestBody Body;

        public DownloadFileARequest() {
        }

        public DownloadFileARequest(SFP.PortalService.DownloadFileARequestBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class DownloadFileARequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string DomainName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string LoginName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string Password;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string FilePath;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string FileName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=5)]
        public string strRetError;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order = 6)]
        public string Code;

        public DownloadFileARequestBody() {
        }
        
        public DownloadFileARequestBody(string DomainName, string LoginName, string Password, string FilePath, string FileName, string strRetError, string Code) {
            this.DomainName = DomainName;
            this.LoginName = LoginName;
            this.Password = Password;
            this.FilePath = FilePath;
            this.FileName = FileName;
            this.strRetError = strRetError;
            this.Code = Code;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class DownloadFileAResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public byte[] DownloadFileAResult;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string strRetError;
        
        public DownloadFileAResponseBody() {
        }
        
        public DownloadFileAResponseBody(byte[] DownloadFileAResult, string strRetError) {
            this.DownloadFileAResult = DownloadFileAResult;
            this.strRetError = strRetError;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class DownloadFileRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="DownloadFile", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.DownloadFileRequestBody Body;
        
        public DownloadFileRequest() {
        }
        
        public DownloadFileRequest(SFP.PortalService.DownloadFileRequestBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class DownloadFileRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string DomainName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string LoginName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string Password;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=3)]
        public string FilePath;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=4)]
        public string FileName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=5)]
        public byte[] fData;

        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order = 6)]
        public string Code;

        public DownloadFileRequestBody() {
        }
        
        public DownloadFileRequestBody(string DomainName, string LoginName, string Password, string FilePath, string FileName, byte[] fData, string Code) {
            this.DomainName = DomainName;
            this.LoginName = LoginName;
            this.Password = Password;
            this.FilePath = FilePath;
            this.FileName = FileName;
            this.fData = fData;
            this.Code = Code;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class DownloadFileResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="DownloadFileResponse", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.DownloadFileResponseBody Body;
        
        public DownloadFileResponse() {
        }
        
        public DownloadFileResponse(SFP.PortalService.DownloadFileResponseBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class DownloadFileResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string DownloadFileResult;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public byte[] fData;
        
        public DownloadFileResponseBody() {
        }
        
        public DownloadFileResponseBody(string DownloadFileResult, byte[] fData) {
            this.DownloadFileResult = DownloadFileResult;
            this.fData = fData;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class ServiceEntryResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="ServiceEntryResponse", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.ServiceEntryResponseBody Body;
        
        public ServiceEntryResponse() {
        }
        
        public ServiceEntryResponse(SFP.PortalService.ServiceEntryResponseBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class ServiceEntryResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string ServiceEntryResult;
        
        public ServiceEntryResponseBody() {
        }
        
        public ServiceEntryResponseBody(string ServiceEntryResult) {
            this.ServiceEntryResult = ServiceEntryResult;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class UploadFileRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="UploadFile", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.UploadFileRequestBody Body;
        
        public UploadFileRequest() {
        }
        
        public UploadFileRequest(SFP.PortalService.UploadFileRequestBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class UploadOrganizerRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="UploadOrganizer", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.UploadOrganizerRequestBody Body;
        
        public UploadOrganizerRequest() {
        }
        
        public UploadOrganizerRequest(SFP.PortalService.UploadOrganizerRequestBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class UploadOrganizerResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="UploadOrganizerResponse", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.UploadOrganizerResponseBody Body;
        
        public UploadOrganizerResponse() {
        }
        
        public UploadOrganizerResponse(SFP.PortalService.UploadOrganizerResponseBody Body) {
            this.Body = Body;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.fileportal.example/")]
    public partial class UploadOrganizerResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string UploadOrganizerResult;
        
        public UploadOrganizerResponseBody() {
        }
        
        public UploadOrganizerResponseBody(string UploadOrganizerResult) {
            this.UploadOrganizerResult = UploadOrganizerResult;
        }
    }

    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class DownloadFileAResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="DownloadFileAResponse", Namespace="http://www.fileportal.example/", Order=0)]
        public SFP.PortalService.DownloadFileAResponseBody Body;
        
        public DownloadFileAResponse() {
        }
        
        public DownloadFileAResponse(SFP.PortalService.DownloadFileAResponseBody Body) {
            this.Body = Body;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://www.fileportal.example/", ConfigurationName="PortalService.PortalServiceSoap")]
    public interface PortalServiceSoap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.fileportal.example/ServiceEntry", ReplyAction="*")]
        SFP.PortalService.ServiceEntryResponse ServiceEntry(SFP.PortalService.ServiceEntryRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.fileportal.example/UploadFile", ReplyAction="*")]
        SFP.PortalService.UploadFileResponse UploadFile(SFP.PortalService.UploadFileRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.fileportal.example/UploadFileB", ReplyAction="*")]
        SFP.PortalService.UploadFileBResponse UploadFileB(SFP.PortalService.UploadFileBRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.fileportal.example/UploadOrganizer", ReplyAction="*")]
        SFP.PortalService.UploadOrganizerResponse UploadOrganizer(SFP.PortalService.UploadOrganizerRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.fileportal.example/DownloadFileA", ReplyAction="*")]
        SFP.PortalService.DownloadFileAResponse DownloadFileA(SFP.PortalService.DownloadFileARequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://www.fileportal.example/DownloadFile", ReplyAction="*")]
        SFP.PortalService.DownloadFileResponse DownloadFile(SFP.PortalService.DownloadFileRequest request);
    }
}
