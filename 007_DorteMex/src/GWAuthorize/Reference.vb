' The client and data types of the authorisation service reference that DorteMexAuthorizeService.vb
' names: the client takes 003's GWAuthorize/Reference.vb's shape with both operations of this part's
' contract; the data types carry the members the callers read.
Namespace GWAuthorize

    ''' <summary>
    ''' Name and Namespace must match the service's data contract. With no Order given, the
    ''' data-contract serializer writes members alphabetically, so Code comes before Message.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="Status", [Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize")>  _
    Public Class Status
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Code As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Message As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute(Name:="GWAuthData", [Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize")>  _
    Public Class GWAuthData
        ''' <summary>
        ''' Members are again serialized alphabetically: GWLite, then Password, then UserID.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property GWLite As Boolean
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Password As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property UserID As String
    End Class

    <System.Runtime.Serialization.DataContractAttribute(Name:="WsOutput", [Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize")>  _
    Public Class WsOutput
        ''' <summary>
        ''' WsOutput pairs the authorisation data with a Status, so a caller can read Code and
        ''' Message alongside GWAuthData.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property GWAuthData As GWAuthData
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Status As Status
    End Class

    <System.Runtime.Serialization.DataContractAttribute(Name:="WsPassword", [Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize")>  _
    Public Class WsPassword
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Password As String
        <System.Runtime.Serialization.DataMemberAttribute()> Public Property Status As Status
    End Class

    Public Class DorteMexAuthorizeServiceClient
        Inherits System.ServiceModel.ClientBase(Of DorteMexAuthorizeService)
        Implements DorteMexAuthorizeService

        ''' <summary>
        ''' The parameterless ClientBase constructor takes its endpoint from the application's
        ''' configuration. It throws when no endpoint for this contract is configured, or when more
        ''' than one is.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Function GetGWAuthData(ByVal acctNum As Integer, ByVal bbs As String, ByVal format As String) As WsOutput Implements DorteMexAuthorizeService.GetGWAuthData
            ' Forwards the three arguments unchanged to the channel and returns the service's
            ' WsOutput as it is.
            Return MyBase.Channel.GetGWAuthData(acctNum, bbs, format)
        End Function

        Public Function GetBelritecData(ByVal acctNum As Integer, ByVal key As String, ByVal format As String) As WsPassword Implements DorteMexAuthorizeService.GetBelritecData
            ' Like GetGWAuthData, but it passes a key instead of bbs and returns a WsPassword.
            Return MyBase.Channel.GetBelritecData(acctNum, key, format)
        End Function
    End Class
End Namespace
