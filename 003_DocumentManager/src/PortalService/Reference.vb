' Describes the SOAP messages and the client for a portal service with four operations: a service
' entry call, a file upload, and two file download variants. Each operation has request and
' response message classes whose single Body member becomes the body element. Each also has body
' classes whose members are written in their Order sequence. The client offers two overloads per
' operation. One takes and returns whole message objects and sends them over the channel. The
' other copies its arguments into a new request, calls the first through the service interface,
' and unwraps the reply, including any by-reference outputs.
Option Strict On
Option Explicit On


Namespace PortalService
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class ServiceEntryRequest
        
        ''' <summary>
        ''' IsWrapped is false, so no extra wrapper element is written. This member is itself the
        ''' element named after the operation in the service namespace, and the body class's members
        ''' appear as its children.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="ServiceEntry", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.ServiceEntryRequestBody
        
        ''' <summary>
        ''' The parameterless constructor leaves Body as Nothing. The client's argument-taking
        ''' overloads assign a fresh body right after construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.ServiceEntryRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class ServiceEntryRequestBody
        
        ''' <summary>
        ''' EmitDefaultValue false means a Nothing string is left out of the message entirely,
        ''' rather than sent as an empty or nil element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Data As String
        
        ''' <summary>
        ''' AcctNum has no EmitDefaultValue setting, so the account number is always written, even
        ''' when it is 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public AcctNum As Integer
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Login As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Pwd As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public ClientPortalLink As String
        
        ''' <summary>
        ''' Members start as Nothing and 0. A body built this way and sent unchanged therefore
        ''' carries only the AcctNum element, with value 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores each argument in the same-named field. The string references are kept as passed.
        ''' </summary>
        Public Sub New(ByVal Data As String, ByVal AcctNum As Integer, ByVal Login As String, ByVal Pwd As String, ByVal ClientPortalLink As String)
            MyBase.New
            Me.Data = Data
            Me.AcctNum = AcctNum
            Me.Login = Login
            Me.Pwd = Pwd
            Me.ClientPortalLink = ClientPortalLink
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class ServiceEntryResponse
        
        ''' <summary>
        ''' Mirrors the request side: this member is the reply element named after the operation
        ''' with Response appended, and it carries the body class below.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="ServiceEntryResponse", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.ServiceEntryResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.ServiceEntryResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class ServiceEntryResponseBody
        
        ''' <summary>
        ''' If the reply has no such element, the field stays Nothing, and the argument-taking
        ''' ServiceEntry overload returns Nothing to its caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ServiceEntryResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ServiceEntryResult As String)
            MyBase.New
            Me.ServiceEntryResult = ServiceEntryResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class UploadFileRequest
        
        ''' <summary>
        ''' This is the element named after the upload operation; its body holds the file bytes
        ''' together with the naming, location and credential strings.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadFile", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.UploadFileRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.UploadFileRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class UploadFileRequestBody
        
        ''' <summary>
        ''' Holds the file content. A Nothing array is omitted, but a zero-length array is not the
        ''' type's default value, so it is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public f() As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public fileName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public DomainName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public FilePath As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public LoginName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Pwd As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public clientFolder As String
        
        ''' <summary>
        ''' sendEmail is the only member of this body without EmitDefaultValue false. False is
        ''' written explicitly rather than dropped, so every upload carries this element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public sendEmail As Boolean
        
        ''' <summary>
        ''' Code is last in Order, so it is written after sendEmail. Changing any Order value moves
        ''' where that element appears in the message.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public Code As String
        
        ''' <summary>
        ''' Every reference member stays Nothing and sendEmail stays False. Sending this body
        ''' unchanged yields only the sendEmail element.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter order happens to match member Order, but the assignments are by name.
        ''' Reordering the parameters would not change the wire layout.
        ''' </summary>
        Public Sub New(ByVal f() As Byte, ByVal fileName As String, ByVal DomainName As String, ByVal FilePath As String, ByVal LoginName As String, ByVal Pwd As String, ByVal clientFolder As String, ByVal sendEmail As Boolean, ByVal Code As String)
            MyBase.New
            Me.f = f
            Me.fileName = fileName
            Me.DomainName = DomainName
            Me.FilePath = FilePath
            Me.LoginName = LoginName
            Me.Pwd = Pwd
            Me.clientFolder = clientFolder
            Me.sendEmail = sendEmail
            Me.Code = Code
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class UploadFileResponse
        
        ''' <summary>
        ''' The reply element for the upload; its body carries a single result string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadFileResponse", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.UploadFileResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.UploadFileResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class UploadFileResponseBody
        
        ''' <summary>
        ''' This field stays Nothing when the reply omits the element, and the argument-taking
        ''' UploadFile then returns Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UploadFileResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UploadFileResult As String)
            MyBase.New
            Me.UploadFileResult = UploadFileResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class DownloadFileARequest
        
        ''' <summary>
        ''' The request element for the variant that returns the file bytes as its result.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DownloadFileA", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.DownloadFileARequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.DownloadFileARequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class DownloadFileARequestBody
        
        ''' <summary>
        ''' Every member of this body is a string omitted when Nothing, so an unchanged instance
        ''' produces an empty body element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DomainName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public LoginName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Password As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public FilePath As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public FileName As String
        
        ''' <summary>
        ''' The error text also travels outbound: the argument-taking DownloadFileA copies the
        ''' caller's current ByRef value here before the call.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public strRetError As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public Code As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DomainName As String, ByVal LoginName As String, ByVal Password As String, ByVal FilePath As String, ByVal FileName As String, ByVal strRetError As String, ByVal Code As String)
            MyBase.New
            Me.DomainName = DomainName
            Me.LoginName = LoginName
            Me.Password = Password
            Me.FilePath = FilePath
            Me.FileName = FileName
            Me.strRetError = strRetError
            Me.Code = Code
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class DownloadFileAResponse
        
        ''' <summary>
        ''' The reply element for DownloadFileA, carrying both the bytes and the error text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DownloadFileAResponse", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.DownloadFileAResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.DownloadFileAResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class DownloadFileAResponseBody
        
        ''' <summary>
        ''' Holds the downloaded bytes. It stays Nothing when the reply omits the element, and the
        ''' argument-taking overload returns it as is.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DownloadFileAResult() As Byte
        
        ''' <summary>
        ''' The argument-taking DownloadFileA reads this back into the caller's ByRef variable,
        ''' replacing whatever value was sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public strRetError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DownloadFileAResult() As Byte, ByVal strRetError As String)
            MyBase.New
            Me.DownloadFileAResult = DownloadFileAResult
            Me.strRetError = strRetError
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class DownloadFileRequest
        
        ''' <summary>
        ''' The request element for the variant whose byte array travels in both directions.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DownloadFile", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.DownloadFileRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.DownloadFileRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class DownloadFileRequestBody
        
        ''' <summary>
        ''' Carries the same location and credential fields as the A variant. Here the byte array is
        ''' the in/out value, and the textual result is the return value instead of an out
        ''' parameter.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DomainName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public LoginName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Password As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public FilePath As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public FileName As String
        
        ''' <summary>
        ''' Holds the request-side copy of the caller's ByRef array. A Nothing array is left out of
        ''' the message; a filled array is sent in full.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public fData() As Byte
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public Code As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DomainName As String, ByVal LoginName As String, ByVal Password As String, ByVal FilePath As String, ByVal FileName As String, ByVal fData() As Byte, ByVal Code As String)
            MyBase.New
            Me.DomainName = DomainName
            Me.LoginName = LoginName
            Me.Password = Password
            Me.FilePath = FilePath
            Me.FileName = FileName
            Me.fData = fData
            Me.Code = Code
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class DownloadFileResponse
        
        ''' <summary>
        ''' The reply element for DownloadFile; its body holds the result string and the returned
        ''' array.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DownloadFileResponse", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.DownloadFileResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DocumentManager.PortalService.DownloadFileResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class DownloadFileResponseBody
        
        ''' <summary>
        ''' The argument-taking DownloadFile returns this value directly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DownloadFileResult As String
        
        ''' <summary>
        ''' This array replaces the caller's ByRef array after the call. If the reply lacks it, the
        ''' caller's variable becomes Nothing even if it held data before.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public fData() As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DownloadFileResult As String, ByVal fData() As Byte)
            MyBase.New
            Me.DownloadFileResult = DownloadFileResult
            Me.fData = fData
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class PortalServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of DocumentManager.PortalService.PortalServiceSoap)
        Implements DocumentManager.PortalService.PortalServiceSoap
        
        ''' <summary>
        ''' As in other ClientBase clients, the constructors differ only in how the endpoint,
        ''' binding and address are found.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceEntry(ByVal request As DocumentManager.PortalService.ServiceEntryRequest) As DocumentManager.PortalService.ServiceEntryResponse Implements DocumentManager.PortalService.PortalServiceSoap.ServiceEntry
            ' Passes the channel call to WithoutContext as a lambda rather than making it
            ' directly. The request is captured by the closure unchanged.
            Return WithoutContext(Function() Channel.ServiceEntry(request))
        End Function
        
        ''' <summary>
        ''' Builds a fresh request and body on each call, so no message state is shared between
        ''' calls on the same client.
        ''' </summary>
        Public Function ServiceEntry(ByVal Data As String, ByVal AcctNum As Integer, ByVal Login As String, ByVal Pwd As String, ByVal ClientPortalLink As String) As String
            Dim inValue As DocumentManager.PortalService.ServiceEntryRequest = New DocumentManager.PortalService.ServiceEntryRequest()
            inValue.Body = New DocumentManager.PortalService.ServiceEntryRequestBody()
            inValue.Body.Data = Data
            inValue.Body.AcctNum = AcctNum
            inValue.Body.Login = Login
            inValue.Body.Pwd = Pwd
            inValue.Body.ClientPortalLink = ClientPortalLink
            ' Calling through the interface cast dispatches to the message-level ServiceEntry
            ' above, so both overloads share one send path. The body is read without a null check,
            ' so a reply without a body raises NullReferenceException on the next line.
            Dim retVal As DocumentManager.PortalService.ServiceEntryResponse = CType(Me,DocumentManager.PortalService.PortalServiceSoap).ServiceEntry(inValue)
            Return retVal.Body.ServiceEntryResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function UploadFile(ByVal request As DocumentManager.PortalService.UploadFileRequest) As DocumentManager.PortalService.UploadFileResponse Implements DocumentManager.PortalService.PortalServiceSoap.UploadFile
            ' Uses the same WithoutContext pattern as ServiceEntry, sending the prebuilt upload
            ' message.
            Return WithoutContext(Function() Channel.UploadFile(request))
        End Function
        
        ''' <summary>
        ''' For example, passing f as a 3-byte array, fileName as a short string, every other string
        ''' as Nothing and sendEmail as False gives a body with only the f, fileName and sendEmail
        ''' elements.
        ''' </summary>
        Public Function UploadFile(ByVal f() As Byte, ByVal fileName As String, ByVal DomainName As String, ByVal FilePath As String, ByVal LoginName As String, ByVal Pwd As String, ByVal clientFolder As String, ByVal sendEmail As Boolean, ByVal Code As String) As String
            Dim inValue As DocumentManager.PortalService.UploadFileRequest = New DocumentManager.PortalService.UploadFileRequest()
            inValue.Body = New DocumentManager.PortalService.UploadFileRequestBody()
            inValue.Body.f = f
            inValue.Body.fileName = fileName
            inValue.Body.DomainName = DomainName
            inValue.Body.FilePath = FilePath
            inValue.Body.LoginName = LoginName
            inValue.Body.Pwd = Pwd
            inValue.Body.clientFolder = clientFolder
            inValue.Body.sendEmail = sendEmail
            inValue.Body.Code = Code
            ' Dispatches through the message-level UploadFile overload, then unwraps the single
            ' result string from the reply body.
            Dim retVal As DocumentManager.PortalService.UploadFileResponse = CType(Me,DocumentManager.PortalService.PortalServiceSoap).UploadFile(inValue)
            Return retVal.Body.UploadFileResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DownloadFileA(ByVal request As DocumentManager.PortalService.DownloadFileARequest) As DocumentManager.PortalService.DownloadFileAResponse Implements DocumentManager.PortalService.PortalServiceSoap.DownloadFileA
            ' Uses the same WithoutContext pattern, returning the whole reply message with both
            ' bytes and error text.
            Return WithoutContext(Function() Channel.DownloadFileA(request))
        End Function
        
        ''' <summary>
        ''' strRetError is ByRef: its incoming value is sent with the request and then overwritten
        ''' with the reply's value. After the call the caller sees the service's error text, or
        ''' Nothing if the reply had none.
        ''' </summary>
        Public Function DownloadFileA(ByVal DomainName As String, ByVal LoginName As String, ByVal Password As String, ByVal FilePath As String, ByVal FileName As String, ByRef strRetError As String, ByVal Code As String) As Byte()
            Dim inValue As DocumentManager.PortalService.DownloadFileARequest = New DocumentManager.PortalService.DownloadFileARequest()
            inValue.Body = New DocumentManager.PortalService.DownloadFileARequestBody()
            inValue.Body.DomainName = DomainName
            inValue.Body.LoginName = LoginName
            inValue.Body.Password = Password
            inValue.Body.FilePath = FilePath
            inValue.Body.FileName = FileName
            inValue.Body.strRetError = strRetError
            inValue.Body.Code = Code
            Dim retVal As DocumentManager.PortalService.DownloadFileAResponse = CType(Me,DocumentManager.PortalService.PortalServiceSoap).DownloadFileA(inValue)
            ' The output parameter is assigned before the return, so it is set even when the
            ' returned array is Nothing.
            strRetError = retVal.Body.strRetError
            Return retVal.Body.DownloadFileAResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DownloadFile(ByVal request As DocumentManager.PortalService.DownloadFileRequest) As DocumentManager.PortalService.DownloadFileResponse Implements DocumentManager.PortalService.PortalServiceSoap.DownloadFile
            ' Uses the same WithoutContext pattern, sending the message whose body carries the
            ' byte array outbound.
            Return WithoutContext(Function() Channel.DownloadFile(request))
        End Function
        
        ''' <summary>
        ''' Mirrors DownloadFileA with the roles swapped: the byte array is the ByRef in/out
        ''' parameter, and the result string is the return value. Any data already in fData is
        ''' copied into the request and sent to the service as well.
        ''' </summary>
        Public Function DownloadFile(ByVal DomainName As String, ByVal LoginName As String, ByVal Password As String, ByVal FilePath As String, ByVal FileName As String, ByRef fData() As Byte, ByVal Code As String) As String
            Dim inValue As DocumentManager.PortalService.DownloadFileRequest = New DocumentManager.PortalService.DownloadFileRequest()
            inValue.Body = New DocumentManager.PortalService.DownloadFileRequestBody()
            inValue.Body.DomainName = DomainName
            inValue.Body.LoginName = LoginName
            inValue.Body.Password = Password
            inValue.Body.FilePath = FilePath
            inValue.Body.FileName = FileName
            inValue.Body.fData = fData
            inValue.Body.Code = Code
            Dim retVal As DocumentManager.PortalService.DownloadFileResponse = CType(Me,DocumentManager.PortalService.PortalServiceSoap).DownloadFile(inValue)
            ' Only the caller's variable is repointed to the reply's array; the array object the
            ' caller passed in is not modified.
            fData = retVal.Body.fData
            Return retVal.Body.DownloadFileResult
        End Function
    End Class
End Namespace
