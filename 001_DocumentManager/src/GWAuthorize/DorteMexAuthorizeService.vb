' Defines a one-operation WCF contract that sends an integer account number and two strings, bbs
' and format, and returns a WsOutput. Because the contract namespace is empty, its message
' elements are unqualified.
Option Strict On
Option Explicit On


Namespace GWAuthorize
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="", ConfigurationName:="GWAuthorize.DorteMexAuthorizeService")>  _
    Public Interface DorteMexAuthorizeService
        
        <System.ServiceModel.OperationContractAttribute(Action:="urn:DorteMexAuthorizeService/GetGWAuthData", ReplyAction:="urn:DorteMexAuthorizeService/GetGWAuthDataResponse")>  _
        Function GetGWAuthData(ByVal acctNum As Integer, ByVal bbs As String, ByVal format As String) As DocumentManager.GWAuthorize.WsOutput
    End Interface
    
End Namespace
