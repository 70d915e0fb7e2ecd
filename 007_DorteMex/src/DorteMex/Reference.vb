' Declares the request and response message types and the client proxy for a SOAP service called
' through WCF. The service covers usage reports, client registration, job submission, status
' queries, result download and an echo call. Request wrappers hold their arguments in public
' fields, which become ordered child elements of a wrapper element named after the operation;
' response wrappers carry the result in a single [return] field. PrimaryServicesClient pairs each
' operation with a contract method that hands the wrapper to the channel, and an overload that
' builds the wrapper from plain arguments, calls through the contract and unwraps [return]. Calls
' share no state except the channel ClientBase holds, so they need no fixed order.
Namespace DorteMex
    
    ''' <summary>
    ''' Result type for the usage report operation. It extends queryResponse, so the base type's
    ''' members are serialized alongside the report, and XmlType puts it in the service's namespace.
    ''' Serializable lets the object graph be copied by binary or remoting serialization as well as
    ''' by XmlSerializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class usageReportRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Backing store for usageReport. It stays Nothing when the response carries no usageReport
        ''' element.
        ''' </summary>
        Private usageReportField As usageReportBundle
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property usageReport() As usageReportBundle
            Get
                ' Returns the stored bundle unchanged. XmlSerializer also uses this getter when it
                ' writes the object back out.
                Return Me.usageReportField
            End Get
            Set
                ' The value is stored before the notification on the next line. Listeners that
                ' react to the change then read the new bundle, not the old one.
                Me.usageReportField = value
                ' RaisePropertyChanged comes from the queryResponse chain. The string must match
                ' the property name exactly, or name-based bindings miss the change.
                Me.RaisePropertyChanged("usageReport")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="getUsageReport", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class getUsageReport
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public reportOptions As reportOptions
        
        '''<remarks/>
        Public Sub New()
            ' The parameterless constructor lets WCF create an empty wrapper when reading or
            ' building a message. reportOptions stays Nothing until it is assigned, and a null
            ' member is simply left out of the wrapper element.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal reportOptions As reportOptions)
            MyBase.New
            ' Stores the caller's reference as is, with no check or copy. Later changes to the
            ' options object before sending are therefore seen in the message.
            Me.reportOptions = reportOptions
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="getUsageReportResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class getUsageReportResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As usageReportRsp
        
        '''<remarks/>
        Public Sub New()
            ' Used when the reply is deserialized: WCF builds the empty wrapper first and then
            ' fills [return] from the getUsageReportResponse body.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal [return] As usageReportRsp)
            MyBase.New
            ' The field is bracketed because Return is a keyword. It still maps to an element
            ' named return, which is what the convenience method unwraps.
            Me.[return] = [return]
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="registerClient", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class registerClient
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public client As client
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=1)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public preferenceTemplateXml As preferenceTemplate
        
        '''<remarks/>
        Public Sub New()
            ' Leaves both members Nothing so that a caller or the framework can fill them field by
            ' field.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal client As client, ByVal preferenceTemplateXml As preferenceTemplate)
            ' Order 0 puts client first and Order 1 puts preferenceTemplateXml second inside the
            ' registerClient wrapper. Swapping the Order values changes the element sequence the
            ' service receives.
            MyBase.New
            Me.client = client
            ' The template is sent as a typed preferenceTemplate object under the element name
            ' preferenceTemplateXml, not as a raw XML string.
            Me.preferenceTemplateXml = preferenceTemplateXml
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="registerClientResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class registerClientResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As registerClientRsp
        
        '''<remarks/>
        Public Sub New()
            ' Empty wrapper for deserializing the registration reply.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal [return] As registerClientRsp)
            MyBase.New
            ' Holds the registerClientRsp that the registerClient overload taking plain arguments
            ' returns to its caller.
            Me.[return] = [return]
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="downloadResult", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class downloadResult
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public job As job
        
        '''<remarks/>
        Public Sub New()
            ' Request for fetching a finished job's output. Only the job element is sent, so the
            ' job object alone must identify what to download.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal job As job)
            MyBase.New
            ' Keeps the caller's job reference. The same job type is also sent by submitJob and
            ' markJobDownloaded.
            Me.job = job
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="downloadResultResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class downloadResultResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As downloadResultRsp
        
        '''<remarks/>
        Public Sub New()
            ' Empty wrapper for deserializing the download reply.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal [return] As downloadResultRsp)
            MyBase.New
            ' Carries the downloadResultRsp unwrapped by PrimaryServicesClient.downloadResult.
            Me.[return] = [return]
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="submitJob", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class submitJob
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public job As job
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=1)>  _
        <System.Xml.Serialization.XmlElementAttribute("attachedFiles", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public attachedFiles() As originalDocument
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=2)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public preferenceTemplate As preferenceTemplate
        
        '''<remarks/>
        Public Sub New()
            ' Leaves job, attachedFiles and preferenceTemplate as Nothing; each null member is
            ' omitted from the submitJob wrapper.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal job As job, ByVal attachedFiles() As originalDocument, ByVal preferenceTemplate As preferenceTemplate)
            ' Members go out in Order 0 to 2: job, then the attached files, then the preference
            ' template.
            MyBase.New
            Me.job = job
            ' Because attachedFiles is an array marked with XmlElement, each document becomes its
            ' own sibling attachedFiles element with no enclosing list element. An empty or null
            ' array therefore sends no attachedFiles elements at all. For example, three documents
            ' produce three consecutive attachedFiles elements between job and preferenceTemplate.
            Me.attachedFiles = attachedFiles
            Me.preferenceTemplate = preferenceTemplate
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="getJobStatus", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class getJobStatus
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public jobQueryCriteria As jobQueryCriteria
        
        '''<remarks/>
        Public Sub New()
            ' Empty request for a status query; jobQueryCriteria is filled in afterwards.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal jobQueryCriteria As jobQueryCriteria)
            MyBase.New
            ' The criteria object is the only body member, so all filtering the service applies
            ' must come from it.
            Me.jobQueryCriteria = jobQueryCriteria
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="getJobStatusResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class getJobStatusResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As jobStatusQueryRsp
        
        '''<remarks/>
        Public Sub New()
            ' Empty wrapper for deserializing the status reply.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal [return] As jobStatusQueryRsp)
            MyBase.New
            ' Holds the jobStatusQueryRsp returned by PrimaryServicesClient.getJobStatus.
            Me.[return] = [return]
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="getTokenInfoResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class getTokenInfoResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As tokenInventoryRsp
        
        '''<remarks/>
        Public Sub New()
            ' Reply to getTokenInfo. Its request side carries no arguments, so this response is
            ' the only part of that exchange with a body member.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal [return] As tokenInventoryRsp)
            MyBase.New
            ' Stores the tokenInventoryRsp returned by the parameterless getTokenInfo overload.
            Me.[return] = [return]
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="updateClientResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class updateClientResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As updateClientRsp
        
        '''<remarks/>
        Public Sub New()
            ' Empty wrapper for deserializing the update reply.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal [return] As updateClientRsp)
            MyBase.New
            ' Holds the updateClientRsp that the updateClient overload taking plain arguments
            ' returns.
            Me.[return] = [return]
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="unregisterClient", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class unregisterClient
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public client As client
        
        '''<remarks/>
        Public Sub New()
            ' Request for removing a client registration. It carries the whole client object
            ' rather than identifiers.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal client As client)
            MyBase.New
            ' The same client type is sent by registerClient, so a client object built for
            ' registration can be reused here.
            Me.client = client
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="isClientRegistered", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class isClientRegistered
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public firmId As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=1)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public clientId As String
        
        '''<remarks/>
        Public Sub New()
            ' Unlike the other client calls, this one identifies the client by two plain strings
            ' instead of a client object.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal firmId As String, ByVal clientId As String)
            ' firmId goes out first (Order 0) and clientId second (Order 1). Passing them in
            ' swapped order still sends valid XML but asks about a different pair.
            MyBase.New
            Me.firmId = firmId
            ' Null strings leave out their element rather than sending an empty one.
            Me.clientId = clientId
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="markJobDownloaded", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class markJobDownloaded
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public job As job
        
        '''<remarks/>
        Public Sub New()
            ' Request that records a job as downloaded. It follows downloadResult in a download
            ' cycle.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal job As job)
            MyBase.New
            ' Keeps the caller's job reference unchanged.
            Me.job = job
        End Sub
    End Class
    
    '''<remarks/>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="echo", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class echo
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0)>  _
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public words As String
        
        '''<remarks/>
        Public Sub New()
            ' Request for the echo operation. Only a single string field is sent, which makes it a
            ' simple round-trip test of endpoint and binding.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal words As String)
            MyBase.New
            ' The text is sent under the element name words inside the echo wrapper.
            Me.words = words
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class PrimaryServicesClient
        Inherits System.ServiceModel.ClientBase(Of Global.DorteMex.DorteMex.PrimaryServices)
        Implements Global.DorteMex.DorteMex.PrimaryServices
        
        ''' <summary>
        ''' Reads the endpoint for the PrimaryServices contract from the application configuration.
        ''' ClientBase throws if that configuration is missing or ambiguous.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks a named endpoint element from configuration, useful when several endpoints exist
        ''' for the same contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named endpoint's binding and settings but overrides its address with the given
        ''' URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, but takes a ready EndpointAddress, which can carry an
        ''' identity and headers as well as the URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the proxy without any configuration file; the caller supplies both binding and
        ''' address in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Explicit implementation of the contract's getUsageReport under a different name, so that
        ''' the convenience overload can use the plain name. It hands the wrapper straight to the
        ''' channel, with no unwrapping.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DorteMex_PrimaryServices_getUsageReport(ByVal request As Global.DorteMex.DorteMex.getUsageReport) As Global.DorteMex.DorteMex.getUsageReportResponse Implements Global.DorteMex.DorteMex.PrimaryServices.getUsageReport
            Return MyBase.Channel.getUsageReport(request)
        End Function
        
        ''' <summary>
        ''' Wraps reportOptions, sends it and returns only the usageReportRsp. Any fault or
        ''' transport error from the channel propagates as an exception.
        ''' </summary>
        Public Function getUsageReport(ByVal reportOptions As reportOptions) As usageReportRsp
            Dim inValue As getUsageReport = New getUsageReport()
            inValue.reportOptions = reportOptions
            ' Casting Me to the contract interface reaches
            ' DorteMex_PrimaryServices_getUsageReport, whatever name it has in the class, so the
            ' call goes through the channel.
            Dim retVal As getUsageReportResponse = CType(Me,PrimaryServices).getUsageReport(inValue)
            ' Returns Nothing when the reply has no return element; callers should check before
            ' using the result.
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' The contract implementation here keeps the name registerClient. The overload on the next
        ''' method can share the name because its parameters differ.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function registerClient(ByVal request As Global.DorteMex.DorteMex.registerClient) As Global.DorteMex.DorteMex.registerClientResponse Implements Global.DorteMex.DorteMex.PrimaryServices.registerClient
            Return MyBase.Channel.registerClient(request)
        End Function
        
        ''' <summary>
        ''' Builds the registerClient wrapper from the two arguments in their element order, sends
        ''' it and unwraps the registerClientRsp.
        ''' </summary>
        Public Function registerClient(ByVal client As client, ByVal preferenceTemplateXml As preferenceTemplate) As registerClientRsp
            Dim inValue As registerClient = New registerClient()
            inValue.client = client
            inValue.preferenceTemplateXml = preferenceTemplateXml
            Dim retVal As registerClientResponse = CType(Me,PrimaryServices).registerClient(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for downloadResult, renamed so that the job-taking overload
        ''' below can use the plain name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DorteMex_PrimaryServices_downloadResult(ByVal request As Global.DorteMex.DorteMex.downloadResult) As Global.DorteMex.DorteMex.downloadResultResponse Implements Global.DorteMex.DorteMex.PrimaryServices.downloadResult
            Return MyBase.Channel.downloadResult(request)
        End Function
        
        ''' <summary>
        ''' A single channel round trip: wrap the job, call through the interface, return the
        ''' downloadResultRsp from [return].
        ''' </summary>
        Public Function downloadResult(ByVal job As job) As downloadResultRsp
            Dim inValue As downloadResult = New downloadResult()
            inValue.job = job
            Dim retVal As downloadResultResponse = CType(Me,PrimaryServices).downloadResult(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Hands a complete submitJob wrapper to the channel and returns the raw submitJobResponse.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function submitJob(ByVal request As Global.DorteMex.DorteMex.submitJob) As Global.DorteMex.DorteMex.submitJobResponse Implements Global.DorteMex.DorteMex.PrimaryServices.submitJob
            Return MyBase.Channel.submitJob(request)
        End Function
        
        ''' <summary>
        ''' The arguments map one to one onto the wrapper fields, so passing attachedFiles as
        ''' Nothing submits a job with no attachedFiles elements.
        ''' </summary>
        Public Function submitJob(ByVal job As job, ByVal attachedFiles() As originalDocument, ByVal preferenceTemplate As preferenceTemplate) As submitJobRsp
            Dim inValue As submitJob = New submitJob()
            inValue.job = job
            inValue.attachedFiles = attachedFiles
            inValue.preferenceTemplate = preferenceTemplate
            ' The cast selects the interface method rather than this overload, since both are
            ' named submitJob.
            Dim retVal As submitJobResponse = CType(Me,PrimaryServices).submitJob(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for getJobStatus, under a different name from the overload
        ''' below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DorteMex_PrimaryServices_getJobStatus(ByVal request As Global.DorteMex.DorteMex.getJobStatus) As Global.DorteMex.DorteMex.getJobStatusResponse Implements Global.DorteMex.DorteMex.PrimaryServices.getJobStatus
            Return MyBase.Channel.getJobStatus(request)
        End Function
        
        ''' <summary>
        ''' Wraps the criteria, queries the service and returns the jobStatusQueryRsp, or Nothing
        ''' when the reply has no return element.
        ''' </summary>
        Public Function getJobStatus(ByVal jobQueryCriteria As jobQueryCriteria) As jobStatusQueryRsp
            Dim inValue As getJobStatus = New getJobStatus()
            inValue.jobQueryCriteria = jobQueryCriteria
            Dim retVal As getJobStatusResponse = CType(Me,PrimaryServices).getJobStatus(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Forwards an existing getTokenInfo request wrapper unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getTokenInfo(ByVal request As Global.DorteMex.DorteMex.getTokenInfo) As Global.DorteMex.DorteMex.getTokenInfoResponse Implements Global.DorteMex.DorteMex.PrimaryServices.getTokenInfo
            Return MyBase.Channel.getTokenInfo(request)
        End Function
        
        ''' <summary>
        ''' The request has nothing to fill in, so this overload just sends a fresh empty
        ''' getTokenInfo wrapper and unwraps the tokenInventoryRsp.
        ''' </summary>
        Public Function getTokenInfo() As tokenInventoryRsp
            Dim inValue As getTokenInfo = New getTokenInfo()
            Dim retVal As getTokenInfoResponse = CType(Me,PrimaryServices).getTokenInfo(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for updateClient, keeping the plain name; overload resolution
        ''' tells it apart from the two-argument version.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function updateClient(ByVal request As Global.DorteMex.DorteMex.updateClient) As Global.DorteMex.DorteMex.updateClientResponse Implements Global.DorteMex.DorteMex.PrimaryServices.updateClient
            Return MyBase.Channel.updateClient(request)
        End Function
        
        ''' <summary>
        ''' Sends the client and its template together. Note that the wrapper field here is named
        ''' preferenceTemplate, while registerClient uses preferenceTemplateXml.
        ''' </summary>
        Public Function updateClient(ByVal client As client, ByVal preferenceTemplate As preferenceTemplate) As updateClientRsp
            Dim inValue As updateClient = New updateClient()
            inValue.client = client
            inValue.preferenceTemplate = preferenceTemplate
            Dim retVal As updateClientResponse = CType(Me,PrimaryServices).updateClient(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for unregisterClient, renamed to leave the plain name for the
        ''' overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DorteMex_PrimaryServices_unregisterClient(ByVal request As Global.DorteMex.DorteMex.unregisterClient) As Global.DorteMex.DorteMex.unregisterClientResponse Implements Global.DorteMex.DorteMex.PrimaryServices.unregisterClient
            Return MyBase.Channel.unregisterClient(request)
        End Function
        
        ''' <summary>
        ''' Wraps the client, sends it and returns the unregisterClientRsp from [return].
        ''' </summary>
        Public Function unregisterClient(ByVal client As client) As unregisterClientRsp
            Dim inValue As unregisterClient = New unregisterClient()
            inValue.client = client
            Dim retVal As unregisterClientResponse = CType(Me,PrimaryServices).unregisterClient(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Hands an isClientRegistered wrapper straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function isClientRegistered(ByVal request As Global.DorteMex.DorteMex.isClientRegistered) As Global.DorteMex.DorteMex.isClientRegisteredResponse Implements Global.DorteMex.DorteMex.PrimaryServices.isClientRegistered
            Return MyBase.Channel.isClientRegistered(request)
        End Function
        
        ''' <summary>
        ''' Copies firmId and clientId into the wrapper in that order, sends it and returns the
        ''' isClientRegisteredRsp.
        ''' </summary>
        Public Function isClientRegistered(ByVal firmId As String, ByVal clientId As String) As isClientRegisteredRsp
            Dim inValue As isClientRegistered = New isClientRegistered()
            inValue.firmId = firmId
            inValue.clientId = clientId
            Dim retVal As isClientRegisteredResponse = CType(Me,PrimaryServices).isClientRegistered(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for markJobDownloaded, under a different name from the overload
        ''' below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DorteMex_PrimaryServices_markJobDownloaded(ByVal request As Global.DorteMex.DorteMex.markJobDownloaded) As Global.DorteMex.DorteMex.markJobDownloadedResponse Implements Global.DorteMex.DorteMex.PrimaryServices.markJobDownloaded
            Return MyBase.Channel.markJobDownloaded(request)
        End Function
        
        ''' <summary>
        ''' Wraps the job, sends it and returns the markJobDownloadedRsp from [return].
        ''' </summary>
        Public Function markJobDownloaded(ByVal job As job) As markJobDownloadedRsp
            Dim inValue As markJobDownloaded = New markJobDownloaded()
            inValue.job = job
            Dim retVal As markJobDownloadedResponse = CType(Me,PrimaryServices).markJobDownloaded(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for echo, renamed so that the string overload can be called
        ''' echo.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DorteMex_PrimaryServices_echo(ByVal request As Global.DorteMex.DorteMex.echo) As Global.DorteMex.DorteMex.echoResponse Implements Global.DorteMex.DorteMex.PrimaryServices.echo
            Return MyBase.Channel.echo(request)
        End Function
        
        ''' <summary>
        ''' Unlike the other overloads, this one returns a plain String, taken from the reply's
        ''' return element. A missing element gives Nothing.
        ''' </summary>
        Public Function echo(ByVal words As String) As String
            Dim inValue As echo = New echo()
            inValue.words = words
            Dim retVal As echoResponse = CType(Me,PrimaryServices).echo(inValue)
            Return retVal.[return]
        End Function
    End Class
End Namespace
