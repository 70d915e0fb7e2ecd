''' <summary>
''' Holds four strings, name, login, pwd and acct, set together by the four-argument constructor or
''' one by one through the public properties.
''' </summary>
Public Class SFPPreparer
    Public Property name As String
    Public Property login As String
    Public Property pwd As String
    Public Property acct As String
    Public Sub New(paramName As String, _
                   paramLogin As String, _
                   paramPWD As String, _
                   paramAcct As String)
        Me.name = paramName
        Me.login = paramLogin
        Me.pwd = paramPWD
        Me.acct = paramAcct
    End Sub

    ''' <summary>
    ''' Leaves all four properties as Nothing until a caller assigns them.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
