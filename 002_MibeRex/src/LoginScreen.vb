''' <summary>
''' The scheduler's login (started without a preparer on the command line): preparer ID and
''' password, checked by Form1 through the tax program's EXTSCHED.
''' </summary>
Public Class LoginScreen
    Inherits Form

    Friend WithEvents IDTXT As New TextBox
    Friend WithEvents PWDTXT As New TextBox
    Friend WithEvents OKBTN As New Button
    Friend WithEvents CancelBTN As New Button

    Public Sub New()
        Text = "MibeRex Login"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(280, 110)
        Dim idLBL As New Label With {.Text = "Preparer ID:", .Location = New Point(12, 15), .AutoSize = True}
        Dim pwdLBL As New Label With {.Text = "Password:", .Location = New Point(12, 45), .AutoSize = True}
        IDTXT.Location = New Point(100, 12) : IDTXT.Size = New Size(165, 20)
        PWDTXT.Location = New Point(100, 42) : PWDTXT.Size = New Size(165, 20)
        PWDTXT.UseSystemPasswordChar = True
        OKBTN.Text = "OK" : OKBTN.Location = New Point(109, 75) : OKBTN.DialogResult = DialogResult.OK
        CancelBTN.Text = "Cancel" : CancelBTN.Location = New Point(190, 75) : CancelBTN.DialogResult = DialogResult.Cancel
        Controls.AddRange({idLBL, IDTXT, pwdLBL, PWDTXT, OKBTN, CancelBTN})
        AcceptButton = OKBTN
        CancelButton = CancelBTN
    End Sub

    Private Sub LoginScreen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A remembered ID goes straight to the password.
        If IDTXT.Text <> "" Then PWDTXT.Focus() Else IDTXT.Focus()
    End Sub
End Class
