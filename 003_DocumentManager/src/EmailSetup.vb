''' <summary>
''' Setup > Email: the sending settings that DDM.Email and EmailControl read from My.Settings (SMTP
''' or the mail program, server, port, login, password and the sender's name).
''' </summary>
Public Class EmailSetup

    Private Sub EmailSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UseSmtpCHK.Checked = My.Settings.emailusesmtp
        ServerTXT.Text = My.Settings.emailserver
        PortTXT.Text = My.Settings.emailport.ToString
        UserTXT.Text = My.Settings.emailusername
        PasswordTXT.Text = My.Settings.emailpassword
        FromNameTXT.Text = My.Settings.emailfromName
    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        My.Settings.emailusesmtp = UseSmtpCHK.Checked
        My.Settings.emailserver = ServerTXT.Text.Trim
        My.Settings.emailport = CInt(Val(PortTXT.Text))
        My.Settings.emailusername = UserTXT.Text.Trim
        My.Settings.emailpassword = PasswordTXT.Text
        My.Settings.emailfromName = FromNameTXT.Text.Trim
        My.Settings.Save()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
