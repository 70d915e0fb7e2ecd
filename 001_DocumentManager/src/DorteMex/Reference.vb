' Declares the contract for a SOAP job service: an enum of job states, and a WCF service interface
' with eleven operations, each taking one request wrapper and returning one response wrapper. A
' client or channel built from this interface sends each request with the SOAP action shown on its
' operation. The configuration name on the interface lets an endpoint in the application config
' bind to it. Option Strict is on, so any conversion between these wrapper types and other values
' must be written out explicitly.
Option Strict On
Option Explicit On


Namespace DorteMex
    
    ''' <summary>
    ''' XmlSerializer writes and reads enum members by name, qualified by this namespace, not by
    ''' their numbers. Renaming a member therefore changes what goes over the wire, while
    ''' renumbering does not.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Enum jobStatusType
        
        ''' <summary>
        ''' The numbers 0 to 6 matter only inside the process. For example, Completed is stored as 3
        ''' but travels as the text "Completed", and an unknown name in a reply makes
        ''' deserialization fail.
        ''' </summary>
        NotSubmitted = 0
        
        ValidationPending = 1
        
        Submitted = 2
        
        Completed = 3
        
        DownloadStarted = 4
        
        Cancelled = 5
        
        Failed = 6
    End Enum
    
    ''' <summary>
    ''' ConfigurationName must match the contract attribute of an endpoint in the config file. If it
    ''' does not, creating a client for this interface finds no endpoint.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://wsserver.primaryservices.dortemex.copanion.com/", ConfigurationName:="DorteMex.PrimaryServices")>  _
    Public Interface PrimaryServices
        
        ''' <summary>
        ''' Each operation sends its Action as the SOAP action, which the server uses to pick the
        ''' operation. ReplyAction "*" makes the client accept a reply carrying any action.
        ''' XmlSerializerFormat with SupportFaults has the XmlSerializer handle both the message
        ''' body and fault details. ServiceKnownType lets a queryResponse be read where a more
        ''' general type is declared. The result part is named "return".
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:GetUsageReport", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function getUsageReport(ByVal request As DocumentManager.DorteMex.getUsageReport) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.getUsageReportResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:RegisterClient", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function registerClient(ByVal request As DocumentManager.DorteMex.registerClient) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.registerClientResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:DownloadResult", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function downloadResult(ByVal request As DocumentManager.DorteMex.downloadResult) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.downloadResultResponse
        
        ''' <summary>
        ''' The request and response are message wrapper types rather than plain parameters, so any
        ''' extra field must be added to those wrapper classes, not to this signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:SubmitJob", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function submitJob(ByVal request As DocumentManager.DorteMex.submitJob) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.submitJobResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:GetJobStatus", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function getJobStatus(ByVal request As DocumentManager.DorteMex.getJobStatus) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.getJobStatusResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:GetTokenInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function getTokenInfo(ByVal request As DocumentManager.DorteMex.getTokenInfo) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.getTokenInfoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:UpdateClient", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function updateClient(ByVal request As DocumentManager.DorteMex.updateClient) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.updateClientResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:UnregisterClient", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function unregisterClient(ByVal request As DocumentManager.DorteMex.unregisterClient) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.unregisterClientResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:IsClientRegistered", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function isClientRegistered(ByVal request As DocumentManager.DorteMex.isClientRegistered) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.isClientRegisteredResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:MarkJobDownloaded", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function markJobDownloaded(ByVal request As DocumentManager.DorteMex.markJobDownloaded) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.markJobDownloadedResponse
        
        ''' <summary>
        ''' A new operation must follow the same pattern, with its own wrapper types and a distinct
        ''' Action. Two operations sharing an action could not be told apart by the server.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:Echo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function echo(ByVal request As DocumentManager.DorteMex.echo) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> DocumentManager.DorteMex.echoResponse
    End Interface
End Namespace
