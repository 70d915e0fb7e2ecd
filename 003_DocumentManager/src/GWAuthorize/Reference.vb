' Defines a serializable status record holding a code and a message, and a client for an
' authorization service. Status can travel through data contract serialization or classic binary
' serialization. It keeps unrecognised incoming elements so they can be written back out, and it
' notifies listeners when a property changes. The client hands its one operation to the channel
' that ClientBase opens, using the endpoint configuration or the binding and address given to its
' constructor.
Option Strict On
Option Explicit On


Namespace GWAuthorize
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Status", [Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize"),  _
     System.SerializableAttribute()>  _
    Partial Public Class Status
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Binary serialization skips this field. Only the data contract serializer fills it, with
        ''' received elements that map to no member, so they survive a read-then-write round trip.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization succeed when a stream lacks this field; the
        ''' field then stays Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MessageField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Code() As String
            Get
                Return Me.CodeField
            End Get
            Set
                ' The comparison is by reference, not by content. Assigning the same string
                ' instance does nothing, while a different instance with equal text still replaces
                ' the field and raises PropertyChanged.
                If (Object.ReferenceEquals(Me.CodeField, value) <> true) Then
                    Me.CodeField = value
                    Me.RaisePropertyChanged("Code")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Message() As String
            Get
                Return Me.MessageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MessageField, value) <> true) Then
                    Me.MessageField = value
                    Me.RaisePropertyChanged("Message")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' With no handlers attached the event does nothing. Handlers run synchronously on the
        ''' setter's thread, before the setter returns.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class DorteMexAuthorizeServiceClient
        Inherits System.ServiceModel.ClientBase(Of DocumentManager.GWAuthorize.DorteMexAuthorizeService)
        Implements DocumentManager.GWAuthorize.DorteMexAuthorizeService
        
        ''' <summary>
        ''' The constructors only choose how ClientBase finds its endpoint: the default configured
        ''' endpoint, a named configuration, a named configuration with an overriding address, or an
        ''' explicit binding and address.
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
        
        Public Function GetGWAuthData(ByVal acctNum As Integer, ByVal bbs As String, ByVal format As String) As WsOutput Implements DocumentManager.GWAuthorize.DorteMexAuthorizeService.GetGWAuthData
            ' The call passes its arguments and result through the channel unchanged, so
            ' communication failures reach the caller as thrown exceptions.
            Return MyBase.Channel.GetGWAuthData(acctNum, bbs, format)
        End Function
    End Class
End Namespace
