Option Strict On
Option Explicit On


Namespace DorteMex
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Enum jobStatusType
        
        '''<remarks/>
        NotSubmitted = 0
        
        '''<remarks/>
        ValidationPending = 1
        
        '''<remarks/>
        Submitted = 2
        
        '''<remarks/>
        Completed = 3
        
        '''<remarks/>
        DownloadStarted = 4
        
        '''<remarks/>
        Cancelled = 5
        
        '''<remarks/>
        Failed = 6
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", ConfigurationName:="DorteMex.PrimaryServices")>  _
    Public Interface PrimaryServices
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:GetUsageReport", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function getUsageReport(ByVal request As getUsageReport) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> getUsageReportResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:RegisterClient", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function registerClient(ByVal request As registerClient) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> registerClientResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:DownloadResult", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function downloadResult(ByVal request As downloadResult) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> downloadResultResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:SubmitJob", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function submitJob(ByVal request As submitJob) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> submitJobResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:GetJobStatus", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function getJobStatus(ByVal request As getJobStatus) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> getJobStatusResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:GetTokenInfo", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function getTokenInfo(ByVal request As getTokenInfo) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> getTokenInfoResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:UpdateClient", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function updateClient(ByVal request As updateClient) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> updateClientResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:UnregisterClient", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function unregisterClient(ByVal request As unregisterClient) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> unregisterClientResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:IsClientRegistered", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function isClientRegistered(ByVal request As isClientRegistered) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> isClientRegisteredResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:MarkJobDownloaded", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function markJobDownloaded(ByVal request As markJobDownloaded) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> markJobDownloadedResponse
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:Echo", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(queryResponse))>  _
        Function echo(ByVal request As echo) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> echoResponse
    End Interface
End Namespace
