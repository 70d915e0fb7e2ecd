''' <summary>
''' Copies the LCD flag, the COM-or-USB choice (USB whenever UseCom is false) and the COM port
''' number between the application settings and the form's controls on load, writing them back only
''' on Save, where Val turns non-numeric port text into 0.
''' </summary>
Public Class SetupOptions

    Private Sub SaveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBTN.Click
        My.MySettings.Default.LCD = LCDCHK.Checked
        My.MySettings.Default.UseCom = COMRDO.Checked
        My.MySettings.Default.ComPort = Val(ComTXT.Text)

        Close()
    End Sub

    Private Sub SetupOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LCDCHK.Checked = My.MySettings.Default.LCD
        If My.MySettings.Default.UseCom Then
            COMRDO.Checked = True
        Else
            USBRDO.Checked = True
        End If

        ComTXT.Text = My.MySettings.Default.ComPort.ToString

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Close()
    End Sub
End Class
