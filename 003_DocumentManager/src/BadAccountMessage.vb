Public Class BadAccountMessage

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.Close()
    End Sub

    Private Sub SFPLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SFPLink.LinkClicked
        ' The link opens whatever text it displays, so editing the label changes the target.
        If IO.Path.DirectorySeparatorChar = "/"c Then System.Diagnostics.Process.Start("xdg-open", SFPLink.Text) Else System.Diagnostics.Process.Start(SFPLink.Text) ' Mono: the desktop's opener
    End Sub

    Sub New(ByVal acctNumber As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ACCTLBL.Text = acctNumber

    End Sub

End Class
