<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailSetup
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UseSmtpCHK = New System.Windows.Forms.CheckBox()
        Me.ServerTXT = New System.Windows.Forms.TextBox()
        Me.PortTXT = New System.Windows.Forms.TextBox()
        Me.UserTXT = New System.Windows.Forms.TextBox()
        Me.PasswordTXT = New System.Windows.Forms.TextBox()
        Me.FromNameTXT = New System.Windows.Forms.TextBox()
        Me.OKBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Dim y As Integer = 40
        For Each caption As String In {"SMTP server:", "Port:", "E-mail address:", "Password:", "From name:"}
            Me.Controls.Add(New System.Windows.Forms.Label() With {.Text = caption, .Location = New System.Drawing.Point(12, y + 3), .AutoSize = True})
            y += 28
        Next
        Me.UseSmtpCHK.Text = "Send through SMTP (else through the mail program)"
        Me.UseSmtpCHK.Location = New System.Drawing.Point(12, 12)
        Me.UseSmtpCHK.AutoSize = True
        Me.UseSmtpCHK.Name = "UseSmtpCHK"
        Me.ServerTXT.Location = New System.Drawing.Point(120, 40)
        Me.ServerTXT.Size = New System.Drawing.Size(220, 20)
        Me.ServerTXT.Name = "ServerTXT"
        Me.PortTXT.Location = New System.Drawing.Point(120, 68)
        Me.PortTXT.Size = New System.Drawing.Size(60, 20)
        Me.PortTXT.Name = "PortTXT"
        Me.UserTXT.Location = New System.Drawing.Point(120, 96)
        Me.UserTXT.Size = New System.Drawing.Size(220, 20)
        Me.UserTXT.Name = "UserTXT"
        Me.PasswordTXT.Location = New System.Drawing.Point(120, 124)
        Me.PasswordTXT.Size = New System.Drawing.Size(220, 20)
        Me.PasswordTXT.UseSystemPasswordChar = True
        Me.PasswordTXT.Name = "PasswordTXT"
        Me.FromNameTXT.Location = New System.Drawing.Point(120, 152)
        Me.FromNameTXT.Size = New System.Drawing.Size(220, 20)
        Me.FromNameTXT.Name = "FromNameTXT"
        Me.OKBTN.Text = "OK"
        Me.OKBTN.Location = New System.Drawing.Point(184, 186)
        Me.OKBTN.Name = "OKBTN"
        Me.CancelBTN.Text = "Cancel"
        Me.CancelBTN.Location = New System.Drawing.Point(265, 186)
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Name = "CancelBTN"
        Me.AcceptButton = Me.OKBTN
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(354, 221)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.UseSmtpCHK, Me.ServerTXT, Me.PortTXT, Me.UserTXT, Me.PasswordTXT, Me.FromNameTXT, Me.OKBTN, Me.CancelBTN})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "EmailSetup"
        Me.Text = "Email Setup"
    End Sub

    Friend WithEvents UseSmtpCHK As System.Windows.Forms.CheckBox
    Friend WithEvents ServerTXT As System.Windows.Forms.TextBox
    Friend WithEvents PortTXT As System.Windows.Forms.TextBox
    Friend WithEvents UserTXT As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTXT As System.Windows.Forms.TextBox
    Friend WithEvents FromNameTXT As System.Windows.Forms.TextBox
    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
End Class
