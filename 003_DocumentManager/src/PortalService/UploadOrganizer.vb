Namespace PortalService

    ' The UploadOrganizer operation of the PortalServiceSoap contract (001's PortalServiceSoap.vb):
    ' its messages, in the shape of UploadFile's, which the service takes with the same fields.

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class UploadOrganizerRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadOrganizer", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.UploadFileRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class UploadOrganizerResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadOrganizerResponse", [Namespace]:="http://www.securefilepro.com/", Order:=0)>  _
        Public Body As DocumentManager.PortalService.UploadOrganizerResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.securefilepro.com/")>  _
    Partial Public Class UploadOrganizerResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UploadOrganizerResult As String
    End Class

    Partial Public Class PortalServiceSoapClient
        Public Function UploadOrganizer(ByVal request As DocumentManager.PortalService.UploadOrganizerRequest) As DocumentManager.PortalService.UploadOrganizerResponse Implements DocumentManager.PortalService.PortalServiceSoap.UploadOrganizer
            Return WithoutContext(Function() Channel.UploadOrganizer(request))
        End Function

        ''' <summary>
        ''' Makes a call with no synchronization context on the thread, then puts it back. The forms
        ''' call the portal on their own thread, which waits for the reply: with its WinForms context
        ''' in place, Mono's HTTP client now and then never completed the call, which then waited out
        ''' the binding's sendTimeout.
        ''' </summary>
        Private Shared Function WithoutContext(Of T)(portalCall As Func(Of T)) As T
            Dim context = Threading.SynchronizationContext.Current
            Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
            Try
                Return portalCall()
            Finally
                Threading.SynchronizationContext.SetSynchronizationContext(context)
            End Try
        End Function
    End Class
End Namespace
