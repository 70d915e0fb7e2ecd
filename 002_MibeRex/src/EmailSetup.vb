''' <summary>
''' The scheduler's e-mail setup: how appointment letters are sent (SMTP server, port, login and
''' sender name; without SMTP through the mail client), kept in the preparer's settings file.
''' </summary>
Public Class EmailSetup
    Inherits Form

    Friend WithEvents UseSmtpCHK As New CheckBox With {.Text = "Send through an SMTP server", .AutoSize = True}
    Friend WithEvents ServerTXT As New TextBox
    Friend WithEvents PortTXT As New TextBox
    Friend WithEvents UserTXT As New TextBox
    Friend WithEvents PasswordTXT As New TextBox With {.UseSystemPasswordChar = True}
    Friend WithEvents FromNameTXT As New TextBox
    Friend WithEvents SaveBTN As New Button With {.Text = "Save"}
    Friend WithEvents CancelBTN As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "E-mail Setup"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(360, 230)
        UseSmtpCHK.Location = New Point(12, 12)
        Controls.Add(UseSmtpCHK)
        Dim y = 42
        ' Each label and text box pair takes a row 28 pixels below the last one, starting at y 42.
        ' After the five pairs y is 42 + 5 × 28 = 182, so the buttons sit at 190.
        For Each pair In {Tuple.Create("Server:", ServerTXT), Tuple.Create("Port:", PortTXT), Tuple.Create("User name:", UserTXT), Tuple.Create("Password:", PasswordTXT), Tuple.Create("From name:", FromNameTXT)}
            Controls.Add(New Label With {.Text = pair.Item1, .Location = New Point(12, y + 3), .AutoSize = True})
            pair.Item2.Location = New Point(110, y) : pair.Item2.Width = 235
            Controls.Add(pair.Item2)
            y += 28
        Next
        SaveBTN.Location = New Point(189, y + 8) : CancelBTN.Location = New Point(270, y + 8)
        Controls.AddRange({SaveBTN, CancelBTN})
        CancelButton = CancelBTN

        ' The fields are filled from the settings object Form1 holds. They are copied back into it
        ' only in SaveBTN_Click, so Cancel leaves the settings as they were.
        Dim s = Form1.settings
        UseSmtpCHK.Checked = s.EmailUseSMTP
        ServerTXT.Text = s.EmailServer
        ' A port of 0, as in settings never saved, shows 587.
        PortTXT.Text = If(s.EmailPort = 0, "587", s.EmailPort.ToString)
        UserTXT.Text = s.EmailUserName
        PasswordTXT.Text = s.EmailPassword
        FromNameTXT.Text = s.EmailFromName
    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        Dim s = Form1.settings
        s.EmailUseSMTP = UseSmtpCHK.Checked
        s.EmailServer = ServerTXT.Text.Trim
        ' Val reads the leading number of the text: "2525" gives 2525, and text with no leading
        ' digits gives 0, which the next opening shows as 587.
        s.EmailPort = CLng(Val(PortTXT.Text))
        s.EmailUserName = UserTXT.Text.Trim
        ' The password is kept as typed, not trimmed, so leading and trailing spaces stay part of
        ' it.
        s.EmailPassword = PasswordTXT.Text
        s.EmailFromName = FromNameTXT.Text.Trim
        ' The whole settings record is rewritten to the logged user's .set file. Form1 supplies
        ' the folder and user name.
        FrmSettings.WriteSettings(Form1, s)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
