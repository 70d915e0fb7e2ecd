''' <summary>
''' Shows the account number passed to the constructor, closes when OK is clicked, and opens the
''' link label's own text when the link is clicked.
''' </summary>
Public Class BadAccountMessage

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.Close()
    End Sub

    Private Sub SFPLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SFPLink.LinkClicked
        ' A "/" separator is taken to mean a Unix-like host; on any other host, Process.Start is
        ' given the link text itself.
        If IO.Path.DirectorySeparatorChar = "/"c Then System.Diagnostics.Process.Start("xdg-open", SFPLink.Text) Else System.Diagnostics.Process.Start(SFPLink.Text) ' Mono: the desktop's opener
    End Sub
    Sub New(ByVal acctNumber As String)
        InitializeComponent()
        ACCTLBL.Text = acctNumber
    End Sub
End Class
