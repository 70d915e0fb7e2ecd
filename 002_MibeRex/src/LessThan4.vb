''' <summary>Told when the .NET Framework 4.5 that Outlook.com needs is not installed.</summary>
Public Class LessThan4
    Inherits Form

    ''' <summary>
    ''' Builds a fixed-size notice centered on its parent, with no maximize or minimize box.
    ''' </summary>
    Public Sub New()
        Text = "MibeRex"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(380, 110)
        MaximizeBox = False
        MinimizeBox = False
        Dim msg As New Label With {.Text = "Push/pull to Outlook.com requires the .NET Framework 4.5 or later. Please install it and try again.", .Location = New Point(12, 12), .Size = New Size(356, 50)}
        ' Its DialogResult closes the form on a click when it is shown with ShowDialog, so no
        ' click handler is needed.
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(293, 75)}
        Controls.AddRange({msg, ok})
        ' Pressing Enter also presses OK.
        AcceptButton = ok
    End Sub
End Class
