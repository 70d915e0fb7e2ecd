' Declares the SOAP contract for a portal service with five operations: a general service entry
' call, two upload calls and two download calls. Each operation takes a request wrapper and
' returns a matching response wrapper. A client binds to this contract through the configuration
' name PortalService.PortalServiceSoap.
Option Strict On
Option Explicit On


Namespace PortalService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://www.securefilepro.com/", ConfigurationName:="PortalService.PortalServiceSoap")>  _
    Public Interface PortalServiceSoap
        
        ''' <summary>
        ''' The request Action URI selects the operation on the server, and ReplyAction "*" lets the
        ''' client accept the reply whatever action it carries.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.securefilepro.com/ServiceEntry", ReplyAction:="*")>  _
        Function ServiceEntry(ByVal request As DocumentManager.PortalService.ServiceEntryRequest) As DocumentManager.PortalService.ServiceEntryResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.securefilepro.com/UploadFile", ReplyAction:="*")>  _
        Function UploadFile(ByVal request As DocumentManager.PortalService.UploadFileRequest) As DocumentManager.PortalService.UploadFileResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.securefilepro.com/UploadOrganizer", ReplyAction:="*")>  _
        Function UploadOrganizer(ByVal request As DocumentManager.PortalService.UploadOrganizerRequest) As DocumentManager.PortalService.UploadOrganizerResponse
        
        ''' <summary>
        ''' DownloadFileA and DownloadFile are separate operations with distinct actions and wrapper
        ''' types. A caller must fill in the wrapper that belongs to the one it calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.securefilepro.com/DownloadFileA", ReplyAction:="*")>  _
        Function DownloadFileA(ByVal request As DocumentManager.PortalService.DownloadFileARequest) As DocumentManager.PortalService.DownloadFileAResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.securefilepro.com/DownloadFile", ReplyAction:="*")>  _
        Function DownloadFile(ByVal request As DocumentManager.PortalService.DownloadFileRequest) As DocumentManager.PortalService.DownloadFileResponse
    End Interface
    
End Namespace
