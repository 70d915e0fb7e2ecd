' Defines the contract that a generated client proxy uses to call a remote authorization service.
' Each of its two operations sends an account number, a string and a format string, and returns
' either a WsOutput or a WsPassword object.
Option Strict On
Option Explicit On


Namespace GWAuthorize
    
    ''' <summary>
    ''' The empty Namespace puts these messages in no XML namespace. ConfigurationName must match
    ''' the contract name in the client endpoint configuration, or the proxy cannot find its
    ''' binding.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="", ConfigurationName:="GWAuthorize.DorteMexAuthorizeService")>  _
    Public Interface DorteMexAuthorizeService
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:DorteMexAuthorizeService/GetGWAuthData", ReplyAction:="urn:DorteMexAuthorizeService/GetGWAuthDataResponse")>  _
        Function GetGWAuthData(ByVal acctNum As Integer, ByVal bbs As String, ByVal format As String) As WsOutput
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:DorteMexAuthorizeService/GetBelritecData", ReplyAction:="urn:DorteMexAuthorizeService/GetBelritecDataResponse")>  _
        Function GetBelritecData(ByVal acctNum As Integer, ByVal key As String, ByVal format As String) As WsPassword
    End Interface
End Namespace
