namespace SFP.PortalService {
    using System.ServiceModel;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class ServiceEntryRequestBody : object {
        
        /// <remarks/>
        public string Data;
        
        /// <remarks/>
        public int AcctNum;
        
        /// <remarks/>
        public string Login;
        
        /// <remarks/>
        public string Pwd;
        
        /// <remarks/>
        public string ClientPortalLink;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class UploadFileRequestBody : object {
        
        /// <remarks/>
        public byte[] f;
        
        /// <remarks/>
        public string fileName;
        
        /// <remarks/>
        public string DomainName;
        
        /// <remarks/>
        public string FilePath;
        
        /// <remarks/>
        public string LoginName;
        
        /// <remarks/>
        public string Pwd;
        
        /// <remarks/>
        public string clientFolder;
        
        /// <remarks/>
        public bool sendEmail;
        
        /// <remarks/>
        public string Code;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class UploadFileBRequestBody : object {
        
        /// <remarks/>
        public byte[] f;
        
        /// <remarks/>
        public string fileName;
        
        /// <remarks/>
        public string DomainName;
        
        /// <remarks/>
        public string FilePath;
        
        /// <remarks/>
        public string LoginName;
        
        /// <remarks/>
        public string Pwd;
        
        /// <remarks/>
        public string clientFolder;
        
        /// <remarks/>
        public bool sendEmail;
        
        /// <remarks/>
        public string Code;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class UploadOrganizerRequestBody : object {
        
        /// <remarks/>
        public byte[] f;
        
        /// <remarks/>
        public string fileName;
        
        /// <remarks/>
        public string DomainName;
        
        /// <remarks/>
        public string FilePath;
        
        /// <remarks/>
        public string LoginName;
        
        /// <remarks/>
        public string Pwd;
        
        /// <remarks/>
        public string clientFolder;
        
        /// <remarks/>
        public bool sendEmail;
        
        /// <remarks/>
        public string Code;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class DownloadFileARequestBody : object {
        
        /// <remarks/>
        public string DomainName;
        
        /// <remarks/>
        public string LoginName;
        
        /// <remarks/>
        public string Password;
        
        /// <remarks/>
        public string FilePath;
        
        /// <remarks/>
        public string FileName;
        
        /// <remarks/>
        public string strRetError;
        
        /// <remarks/>
        public string Code;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class DownloadFileRequestBody : object {
        
        /// <remarks/>
        public string DomainName;
        
        /// <remarks/>
        public string LoginName;
        
        /// <remarks/>
        public string Password;
        
        /// <remarks/>
        public string FilePath;
        
        /// <remarks/>
        public string FileName;
        
        /// <remarks/>
        public byte[] fData;
        
        /// <remarks/>
        public string Code;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class ServiceEntryResponseBody : object {
        
        /// <remarks/>
        public string ServiceEntryResult;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class UploadFileResponseBody : object {
        
        /// <remarks/>
        public string UploadFileResult;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class UploadFileBResponseBody : object {
        
        /// <remarks/>
        public string UploadFileBResult;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class UploadOrganizerResponseBody : object {
        
        /// <remarks/>
        public string UploadOrganizerResult;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class DownloadFileAResponseBody : object {
        
        /// <remarks/>
        public byte[] DownloadFileAResult;
        
        /// <remarks/>
        public string strRetError;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.bradator.example/")]
    public partial class DownloadFileResponseBody : object {
        
        /// <remarks/>
        public string DownloadFileResult;
        
        /// <remarks/>
        public byte[] fData;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ServiceEntry", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class ServiceEntryRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.ServiceEntryRequestBody Body;
        
        public ServiceEntryRequest() {
        }
        
        public ServiceEntryRequest(SFP.PortalService.ServiceEntryRequestBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UploadFile", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class UploadFileRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.UploadFileRequestBody Body;
        
        public UploadFileRequest() {
        }
        
        public UploadFileRequest(SFP.PortalService.UploadFileRequestBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UploadFileB", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class UploadFileBRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.UploadFileBRequestBody Body;
        
        public UploadFileBRequest() {
        }
        
        public UploadFileBRequest(SFP.PortalService.UploadFileBRequestBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UploadOrganizer", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class UploadOrganizerRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.UploadOrganizerRequestBody Body;
        
        public UploadOrganizerRequest() {
        }
        
        public UploadOrganizerRequest(SFP.PortalService.UploadOrganizerRequestBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DownloadFileA", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class DownloadFileARequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.DownloadFileARequestBody Body;
        
        public DownloadFileARequest() {
        }
        
        public DownloadFileARequest(SFP.PortalService.DownloadFileARequestBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DownloadFile", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class DownloadFileRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.DownloadFileRequestBody Body;
        
        public DownloadFileRequest() {
        }
        
        public DownloadFileRequest(SFP.PortalService.DownloadFileRequestBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ServiceEntryResponse", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class ServiceEntryResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.ServiceEntryResponseBody Body;
        
        public ServiceEntryResponse() {
        }
        
        public ServiceEntryResponse(SFP.PortalService.ServiceEntryResponseBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UploadFileResponse", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class UploadFileResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.UploadFileResponseBody Body;
        
        public UploadFileResponse() {
        }
        
        public UploadFileResponse(SFP.PortalService.UploadFileResponseBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UploadFileBResponse", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class UploadFileBResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.UploadFileBResponseBody Body;
        
        public UploadFileBResponse() {
        }
        
        public UploadFileBResponse(SFP.PortalService.UploadFileBResponseBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UploadOrganizerResponse", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class UploadOrganizerResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.UploadOrganizerResponseBody Body;
        
        public UploadOrganizerResponse() {
        }
        
        public UploadOrganizerResponse(SFP.PortalService.UploadOrganizerResponseBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DownloadFileAResponse", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class DownloadFileAResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.DownloadFileAResponseBody Body;
        
        public DownloadFileAResponse() {
        }
        
        public DownloadFileAResponse(SFP.PortalService.DownloadFileAResponseBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DownloadFileResponse", WrapperNamespace="http://www.bradator.example/", IsWrapped=true)]
    public partial class DownloadFileResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://www.bradator.example/", Order=0)]
        public SFP.PortalService.DownloadFileResponseBody Body;
        
        public DownloadFileResponse() {
        }
        
        public DownloadFileResponse(SFP.PortalService.DownloadFileResponseBody Body) {
            this.Body = Body;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://www.bradator.example/", ConfigurationName="PortalService.PortalServiceSoap")]
    public interface PortalServiceSoap {
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="http://www.bradator.example/ServiceEntry", ReplyAction="*")]
        SFP.PortalService.ServiceEntryResponse ServiceEntry(SFP.PortalService.ServiceEntryRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="http://www.bradator.example/UploadFile", ReplyAction="*")]
        SFP.PortalService.UploadFileResponse UploadFile(SFP.PortalService.UploadFileRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="http://www.bradator.example/UploadFileB", ReplyAction="*")]
        SFP.PortalService.UploadFileBResponse UploadFileB(SFP.PortalService.UploadFileBRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="http://www.bradator.example/UploadOrganizer", ReplyAction="*")]
        SFP.PortalService.UploadOrganizerResponse UploadOrganizer(SFP.PortalService.UploadOrganizerRequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="http://www.bradator.example/DownloadFileA", ReplyAction="*")]
        SFP.PortalService.DownloadFileAResponse DownloadFileA(SFP.PortalService.DownloadFileARequest request);
        
        /// <remarks/>
        [System.ServiceModel.OperationContractAttribute(Action="http://www.bradator.example/DownloadFile", ReplyAction="*")]
        SFP.PortalService.DownloadFileResponse DownloadFile(SFP.PortalService.DownloadFileRequest request);
    }
}
