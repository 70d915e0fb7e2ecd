''' <summary>
''' Shows an upload's outcome in a form with status, uploaded file names, destination, remaining
''' space and a login link built from the domain, then closes on OK or opens that link.
''' </summary>
Public Class UploadResult

    Sub New(ByVal ud As UploadData)
        InitializeComponent()
        UpLoadResultLBL.Text = ud.Success
        Dim fileName As String
        For Each fileName In ud.FilesUploaded
            UploadedFilesLVW.Items.Add(fileName)
        Next

        UploadedFilesLVW.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        ' Auto-sizing fits the column to the longest name, so short names are widened to at least
        ' 300 pixels.
        If UploadedFilesLVW.Columns(0).Width < 300 Then
            UploadedFilesLVW.Columns(0).Width = 300
        End If

        LocationLBL.Text = ud.UploadedTo
        SizeLBL.Text = ud.FreeSpace & " of " & ud.TotalSpace & " available."
        LoginLink.Text = "http://" & ud.Domain.Trim & ".docvault.example"
        ' The warning stays visible at 10 percent or less and turns red below 5, so 7 shows it in
        ' the default colour and 3 in red.
        If ud.PercentAvailable > 10 Then SpaceWarningLBL.Visible = False
        If ud.PercentAvailable < 5 Then SpaceWarningLBL.ForeColor = Color.Red
    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.Close()
    End Sub

    Private Sub LoginLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LoginLink.LinkClicked
        If IO.Path.DirectorySeparatorChar = "/"c Then System.Diagnostics.Process.Start("xdg-open", LoginLink.Text) Else System.Diagnostics.Process.Start(LoginLink.Text) ' Mono: the desktop's opener

    End Sub
End Class
