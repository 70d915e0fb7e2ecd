namespace SFP.PortalService {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class PortalServiceSoapClient : System.ServiceModel.ClientBase<PortalServiceSoap>, PortalServiceSoap {
        
        /// <summary>
        /// Initializes a new instance of the PortalServiceSoapClient class.
        /// </summary>
        public PortalServiceSoapClient() {
        }
        
        /// <summary>
        /// Initializes a new instance of the PortalServiceSoapClient class.
        /// </summary>
        /// <param name="endpointConfigurationName">Configuration name used to retrieve the endpoint from config</param>
        public PortalServiceSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        /// <summary>
        /// Initializes a new instance of the PortalServiceSoapClient class.
        /// </summary>
        /// <param name="endpointConfigurationName">Configuration name used to retrieve the endpoint from config</param>
        /// <param name="remoteAddress">Remote address</param>
        public PortalServiceSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        /// <summary>
        /// Initializes a new instance of the PortalServiceSoapClient class.
        /// </summary>
        /// <param name="endpointConfigurationName">Configuration name used to retrieve the endpoint from config</param>
        /// <param name="remoteAddress">Remote address</param>
        public PortalServiceSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        /// <summary>
        /// Initializes a new instance of the PortalServiceSoapClient class.
        /// </summary>
        /// <param name="binding">The binding to be used when communicating</param>
        /// <param name="remoteAddress">The remote address to communicate with</param>
        public PortalServiceSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SFP.PortalService.ServiceEntryResponse SFP.PortalService.PortalServiceSoap.ServiceEntry(SFP.PortalService.ServiceEntryRequest request) {
            return base.Channel.ServiceEntry(request);
        }
        
        public string ServiceEntry(string Data, int AcctNum, string Login, string Pwd, string ClientPortalLink) {
            SFP.PortalService.ServiceEntryRequest inValue = new SFP.PortalService.ServiceEntryRequest();
            inValue.Body = new SFP.PortalService.ServiceEntryRequestBody();
            inValue.Body.Data = Data;
            inValue.Body.AcctNum = AcctNum;
            inValue.Body.Login = Login;
            inValue.Body.Pwd = Pwd;
            inValue.Body.ClientPortalLink = ClientPortalLink;
            SFP.PortalService.ServiceEntryResponse retVal = ((SFP.PortalService.PortalServiceSoap)(this)).ServiceEntry(inValue);
            return retVal.Body.ServiceEntryResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SFP.PortalService.UploadFileResponse SFP.PortalService.PortalServiceSoap.UploadFile(SFP.PortalService.UploadFileRequest request) {
            return base.Channel.UploadFile(request);
        }
        
        public string UploadFile(byte[] f, string fileName, string DomainName, string FilePath, string LoginName, string Pwd, string clientFolder, bool sendEmail, string Code) {
            SFP.PortalService.UploadFileRequest inValue = new SFP.PortalService.UploadFileRequest();
            inValue.Body = new SFP.PortalService.UploadFileRequestBody();
            inValue.Body.f = f;
            inValue.Body.fileName = fileName;
            inValue.Body.DomainName = DomainName;
            inValue.Body.FilePath = FilePath;
            inValue.Body.LoginName = LoginName;
            inValue.Body.Pwd = Pwd;
            inValue.Body.clientFolder = clientFolder;
            inValue.Body.sendEmail = sendEmail;
            inValue.Body.Code = Code;
            SFP.PortalService.UploadFileResponse retVal = ((SFP.PortalService.PortalServiceSoap)(this)).UploadFile(inValue);
            return retVal.Body.UploadFileResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SFP.PortalService.UploadFileBResponse SFP.PortalService.PortalServiceSoap.UploadFileB(SFP.PortalService.UploadFileBRequest request) {
            return base.Channel.UploadFileB(request);
        }
        
        public string UploadFileB(byte[] f, string fileName, string DomainName, string FilePath, string LoginName, string Pwd, string clientFolder, bool sendEmail, string Code) {
            SFP.PortalService.UploadFileBRequest inValue = new SFP.PortalService.UploadFileBRequest();
            inValue.Body = new SFP.PortalService.UploadFileBRequestBody();
            inValue.Body.f = f;
            inValue.Body.fileName = fileName;
            inValue.Body.DomainName = DomainName;
            inValue.Body.FilePath = FilePath;
            inValue.Body.LoginName = LoginName;
            inValue.Body.Pwd = Pwd;
            inValue.Body.clientFolder = clientFolder;
            inValue.Body.sendEmail = sendEmail;
            inValue.Body.Code = Code;
            SFP.PortalService.UploadFileBResponse retVal = ((SFP.PortalService.PortalServiceSoap)(this)).UploadFileB(inValue);
            return retVal.Body.UploadFileBResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SFP.PortalService.UploadOrganizerResponse SFP.PortalService.PortalServiceSoap.UploadOrganizer(SFP.PortalService.UploadOrganizerRequest request) {
            return base.Channel.UploadOrganizer(request);
        }
        
        public string UploadOrganizer(byte[] f, string fileName, string DomainName, string FilePath, string LoginName, string Pwd, string clientFolder, bool sendEmail, string Code) {
            SFP.PortalService.UploadOrganizerRequest inValue = new SFP.PortalService.UploadOrganizerRequest();
            inValue.Body = new SFP.PortalService.UploadOrganizerRequestBody();
            inValue.Body.f = f;
            inValue.Body.fileName = fileName;
            inValue.Body.DomainName = DomainName;
            inValue.Body.FilePath = FilePath;
            inValue.Body.LoginName = LoginName;
            inValue.Body.Pwd = Pwd;
            inValue.Body.clientFolder = clientFolder;
            inValue.Body.sendEmail = sendEmail;
            inValue.Body.Code = Code;
            SFP.PortalService.UploadOrganizerResponse retVal = ((SFP.PortalService.PortalServiceSoap)(this)).UploadOrganizer(inValue);
            return retVal.Body.UploadOrganizerResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SFP.PortalService.DownloadFileAResponse SFP.PortalService.PortalServiceSoap.DownloadFileA(SFP.PortalService.DownloadFileARequest request) {
            return base.Channel.DownloadFileA(request);
        }
        
        public byte[] DownloadFileA(string DomainName, string LoginName, string Password, string FilePath, string FileName, ref string strRetError, string Code) {
            SFP.PortalService.DownloadFileARequest inValue = new SFP.PortalService.DownloadFileARequest();
            inValue.Body = new SFP.PortalService.DownloadFileARequestBody();
            inValue.Body.DomainName = DomainName;
            inValue.Body.LoginName = LoginName;
            inValue.Body.Password = Password;
            inValue.Body.FilePath = FilePath;
            inValue.Body.FileName = FileName;
            inValue.Body.strRetError = strRetError;
            inValue.Body.Code = Code;
            SFP.PortalService.DownloadFileAResponse retVal = ((SFP.PortalService.PortalServiceSoap)(this)).DownloadFileA(inValue);
            strRetError = retVal.Body.strRetError;
            return retVal.Body.DownloadFileAResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SFP.PortalService.DownloadFileResponse SFP.PortalService.PortalServiceSoap.DownloadFile(SFP.PortalService.DownloadFileRequest request) {
            return base.Channel.DownloadFile(request);
        }
        
        public string DownloadFile(string DomainName, string LoginName, string Password, string FilePath, string FileName, ref byte[] fData, string Code) {
            SFP.PortalService.DownloadFileRequest inValue = new SFP.PortalService.DownloadFileRequest();
            inValue.Body = new SFP.PortalService.DownloadFileRequestBody();
            inValue.Body.DomainName = DomainName;
            inValue.Body.LoginName = LoginName;
            inValue.Body.Password = Password;
            inValue.Body.FilePath = FilePath;
            inValue.Body.FileName = FileName;
            inValue.Body.fData = fData;
            inValue.Body.Code = Code;
            SFP.PortalService.DownloadFileResponse retVal = ((SFP.PortalService.PortalServiceSoap)(this)).DownloadFile(inValue);
            fData = retVal.Body.fData;
            return retVal.Body.DownloadFileResult;
        }
    }
}
