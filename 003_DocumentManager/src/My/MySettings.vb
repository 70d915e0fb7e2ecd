Option Strict On
Option Explicit On

Namespace My

    ' The e-mail settings that EmailControl and DDM.Email read and Setup > Email keeps (user scope;
    ' the rest of MySettings is 001's My/Settings.Designer.vb).
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Each property reads and writes its value through the settings base class's indexer,
        ''' under a key spelled exactly as the property name, so renaming one without the other
        ''' breaks the lookup. User scope keeps whatever My.Settings.Save writes for each Windows
        ''' user, and the attribute's default applies until a value has been saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property emailusesmtp() As Boolean
            Get
                ' The stored value comes back as Object, and CType turns it into a Boolean; the
                ' default text "False" becomes False when nothing has been saved yet.
                Return CType(Me("emailusesmtp"), Boolean)
            End Get
            Set(value As Boolean)
                Me("emailusesmtp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property emailserver() As String
            Get
                Return CType(Me("emailserver"), String)
            End Get
            Set(value As String)
                Me("emailserver") = value
            End Set
        End Property

        ''' <summary>
        ''' The default text "587" becomes the Integer 587. EmailSetup saves
        ''' CInt(Val(PortTXT.Text)), so a port box with no leading digits, such as "abc", is saved
        ''' as 0.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("587")>  _
        Public Property emailport() As Integer
            Get
                Return CType(Me("emailport"), Integer)
            End Get
            Set(value As Integer)
                Me("emailport") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property emailusername() As String
            Get
                Return CType(Me("emailusername"), String)
            End Get
            Set(value As String)
                Me("emailusername") = value
            End Set
        End Property

        ''' <summary>
        ''' EmailSetup saves the password exactly as it was typed. The server, user name and sender
        ''' name are trimmed before they are saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property emailpassword() As String
            Get
                Return CType(Me("emailpassword"), String)
            End Get
            Set(value As String)
                Me("emailpassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property emailfromName() As String
            Get
                Return CType(Me("emailfromName"), String)
            End Get
            Set(value As String)
                Me("emailfromName") = value
            End Set
        End Property
    End Class
End Namespace
