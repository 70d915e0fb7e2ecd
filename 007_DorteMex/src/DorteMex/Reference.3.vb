' The types of the PrimaryServices reference that Reference.vb and Reference.2.vb use and no file
' of this part holds: the data types with the members the callers read and set, the *Rsp replies
' in the shape 003's DorteMex/Reference.vb gives them, and the missing message wrappers, all in the
' service namespace of Reference.vb.
Namespace DorteMex

    ''' <summary>
    ''' Base of every *Rsp reply in this file. Its four error members are serialized as unqualified
    ''' child elements in Order 0 to 3, while the type itself belongs to the service namespace.
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class queryResponse
        Implements System.ComponentModel.INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises PropertyChanged with this object as the sender. It is Protected, so only this
        ''' class and the *Rsp classes that inherit from it can call it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
        ''' <summary>
        ''' The name is bracketed because Error is a Visual Basic keyword; the XML element is still
        ''' named error.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property [error] As Boolean
        ''' <summary>
        ''' errorCode, errorSummary and errorDetails hold the service's account of a failure, and
        ''' [error] marks that one happened. Any derived reply inherits all four.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> Public Property errorCode As Integer
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> Public Property errorSummary As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)> Public Property errorDetails As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class job
        ''' <summary>
        ''' The element order of a job follows the Order values 0 to 7, and a reply must send the
        ''' elements in that order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property id As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> Public Property clientId As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> Public Property clientName As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)> Public Property firmName As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)> Public Property type As String
        ''' <summary>
        ''' The XML text must name a member of jobStatusType; an unknown value makes deserialization
        ''' throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)> Public Property status As jobStatusType
        ''' <summary>
        ''' Date is a value type, so a reply without this element leaves it at Date.MinValue rather
        ''' than Nothing. The same holds for completedTime.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)> Public Property submittedTime As Date
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)> Public Property completedTime As Date
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class client
        ''' <summary>
        ''' clientId is the same field that job and completedDocumentBundle carry, and firmId links
        ''' the client to its firm.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property clientId As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> Public Property clientName As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> Public Property firmId As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class tokenInventory
        ''' <summary>
        ''' The four counters are taken as the service sends them. This type computes no relation
        ''' between balance, bought, spent and onHold.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property balance As Integer
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> Public Property bought As Integer
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> Public Property spent As Integer
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)> Public Property onHold As Integer
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class completedDocumentBundle
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property id As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> Public Property clientId As String
        ''' <summary>
        ''' base64Binary carries the byte array as Base64 text inside the element and decodes it
        ''' back to bytes. A missing element leaves the property as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> Public Property document As Byte()
        ''' <summary>
        ''' The number of tokens this completed bundle cost, as the service reports it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)> Public Property tokensUsed As Integer
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class preferenceTemplate
        ''' <summary>
        ''' The choice to receive e-mail when a job completes, and the address to use. updateClient
        ''' sends it after the client.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property emailFlag As Boolean
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> Public Property email As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class usageReportBundle
        ''' <summary>
        ''' Unlike completedDocumentBundle, document comes first here (Order 0) and id second, and
        ''' the XML must keep that order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property document As Byte()
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> Public Property id As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class submitJobRsp
        Inherits queryResponse
        ''' <summary>
        ''' The job element is serialized after the inherited error elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property job As job
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class jobStatusQueryRsp
        Inherits queryResponse
        ''' <summary>
        ''' Because XmlElement is applied to an array, each job is its own repeated "jobs" element
        ''' directly inside the reply, with no wrapping element. IsNullable lets a nil entry arrive
        ''' as Nothing in the array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("jobs", IsNullable:=true, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property jobs As job()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class tokenInventoryRsp
        Inherits queryResponse
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property tokenInventory As tokenInventory
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class downloadResultRsp
        Inherits queryResponse
        ''' <summary>
        ''' The finished job's bundle, carrying its document bytes and token count.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property completedJob As completedDocumentBundle
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class registerClientRsp
        Inherits queryResponse
        ''' <summary>
        ''' The client as the service registered it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property client As client
    End Class

    ''' <summary>
    ''' updateClientRsp, unregisterClientRsp and markJobDownloadedRsp add no members, so a caller
    ''' can learn the result only from the inherited error fields.
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class updateClientRsp
        Inherits queryResponse
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class unregisterClientRsp
        Inherits queryResponse
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class markJobDownloadedRsp
        Inherits queryResponse
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")>  _
    Public Class isClientRegisteredRsp
        Inherits queryResponse
        ''' <summary>
        ''' A Boolean defaults to False, so a reply that leaves out this element reads as "not
        ''' registered".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> Public Property clientRegistered As Boolean
    End Class

    ''' <summary>
    ''' With IsWrapped set, the message body is a single submitJobResponse element in the service
    ''' namespace, and [return] sits inside it. WrapperName must match the operation's response
    ''' element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="submitJobResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true)>  _
    Public Class submitJobResponse
        ''' <summary>
        ''' The name is bracketed because Return is a keyword; the element is still named return and
        ''' is unqualified.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As submitJobRsp
    End Class

    ''' <summary>
    ''' With no body members, the request is an empty getTokenInfo wrapper element, so the operation
    ''' takes no parameters.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="getTokenInfo", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true)>  _
    Public Class getTokenInfo
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="updateClient", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true)>  _
    Public Class updateClient
        ''' <summary>
        ''' The client is sent first (Order 0), followed by its preferenceTemplate (Order 1).
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public client As client
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public preferenceTemplate As preferenceTemplate
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="unregisterClientResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true)>  _
    Public Class unregisterClientResponse
        ''' <summary>
        ''' unregisterClientResponse, isClientRegisteredResponse and markJobDownloadedResponse each
        ''' wrap the matching *Rsp type under a return element, in the same way as
        ''' submitJobResponse.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As unregisterClientRsp
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="isClientRegisteredResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true)>  _
    Public Class isClientRegisteredResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As isClientRegisteredRsp
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="markJobDownloadedResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true)>  _
    Public Class markJobDownloadedResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As markJobDownloadedRsp
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="echoResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.telrotia.com/", IsWrapped:=true)>  _
    Public Class echoResponse
        ''' <summary>
        ''' echoResponse is the only response whose return element is a plain string rather than an
        ''' *Rsp type.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As String
    End Class
End Namespace
