''' <summary>
''' The DorteMex instructions window that the Submit tab's instructions link opens: the steps of a
''' job, the text 001's DortemexStatus shows in a message box.
''' </summary>
Public Class GWInstructions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both controls are built in code and placed with fixed bounds, and no layout engine resizes
    ''' them. Text that needs more than 456 x 270 is cut off.
    ''' </summary>
    Friend WithEvents InstructionsLBL As New Label
    Friend WithEvents OKBTN As New Button

    Public Sub New()
        Text = "DorteMex Instructions"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ' CenterParent takes effect when the form is shown with an owner, for example with
        ' ShowDialog. The fixed border and the missing maximize and minimize boxes keep the size
        ' constant.
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(480, 330)
        InstructionsLBL.SetBounds(12, 12, 456, 270)
        InstructionsLBL.Text = "Follow the steps to submit a DorteMex job.  To submit multiple jobs, follow the steps to save a job then select a new client at Step 1 and repeat the process until all clients are saved ready to submit." & vbNewLine & vbNewLine &
            "Step 1:  Click 'Select Client' to select or change which client needs a job." & vbNewLine & vbNewLine &
            "Step 2: Select the job types desired (by default, all Jobs begin with Organize)  You may select Populate or Trades or both." & vbNewLine & vbNewLine &
            "Step 3: Select 'Add Files' to browse for PDF documents; you may also select 'Scan' to scan client documents now." & vbNewLine & vbNewLine &
            "Step 4 (Optional):  To receive an e-mail once the job is complete, mark the box and enter your email address." & vbNewLine & vbNewLine &
            "Step 5:  Click 'Save' once all files have been added to this clients" & vbNewLine & vbNewLine &
            "Step 6: Submit selected jobs.  You may unselect a job or right-click and delete a job that is not ready to submit." & vbNewLine & vbNewLine &
            "Once a job is completed, it is available to download.  To show previously downloaded jobs, clear the 'Hide downloaded jobs' box."
        OKBTN.Text = "&OK"
        ' The button's right edge, 393 + 75 = 468, lines up with the label's right edge, 12 + 456.
        ' Its top, 292, sits 10 below the label's bottom at 282.
        OKBTN.SetBounds(393, 292, 75, 26)
        Controls.AddRange({InstructionsLBL, OKBTN})
        ' Pressing Enter clicks OKBTN, and its handler closes the form.
        AcceptButton = OKBTN
    End Sub

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        ' OKBTN has no DialogResult set, so this handler is the only thing that closes the form
        ' when it is clicked.
        Close()
    End Sub
End Class
