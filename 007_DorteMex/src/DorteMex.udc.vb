' A scanner-picker dialog: on load a background worker asks EZTwain for its source list, then the
' completed handler fills the combo box with each source name and preselects the one saved as the
' default under the current user's registry key. Select stores the combo text in scannerName and
' as the new default, then closes with OK; Cancel closes without changing either.
Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

Public Class SelectScanner

    Private Sub SelectScanner_Load(sender As Object, e As EventArgs) Handles Me.Load

        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' the data returned will be in e.Result
        Dim strb As New Text.StringBuilder(33)
        Dim idx As Long = -1

        Dim strDefScanner As String = ""
        Try
            ' GetValue returns Nothing when the key is missing, which the next check turns into an
            ' empty string.
            strDefScanner = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Default Scanner", "")
            If IsNothing(strDefScanner) Then
                strDefScanner = ""
            End If
        Catch ex As Exception
            MsgBox("DefScanner: " & ex.Message)
        End Try
        Try
            ' The worker's result is used as a Boolean, so names are read only when the list call
            ' reports success.
            If e.Result Then
                ' Each call writes the next name into strb until it returns False; the trimmed
                ' match means spacing differences still find the default, and if several names
                ' match, the last one is selected.
                While EZTwain.GetNextSourceName(strb)
                    If (strb.ToString().Trim() = strDefScanner.Trim()) Then
                        idx = ScannersCMB.Items.Add(strb.ToString())
                    Else
                        Dim lastindx As Long = ScannersCMB.Items.Add(strb.ToString())
                    End If
                End While
                If idx <> -1 Then
                    ScannersCMB.SelectedIndex = idx
                End If
            End If
        Catch ex As Exception
            MsgBox("Adding: " & ex.Message)
        End Try

    End Sub

    Private Sub backgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Only the list call runs on the worker, so the combo box is touched only in the completed
        ' handler.
        Dim mylist = EZTwain.GetSourceList()
        e.Result = mylist  ' can be anything, used in the Completed function
    End Sub

    Public Property scannerName() As String
        Get
            Return selectedscanner
        End Get
        Set(ByVal value As String)
            selectedscanner = value
        End Set
    End Property
    Private selectedscanner As String

    Private Sub SelectBTN_Click(sender As Object, e As EventArgs) Handles SelectBTN.Click

        Try
            ' scannerName is set before the registry write, so a failed write still leaves the
            ' choice set and the dialog closing with OK.
            scannerName = ScannersCMB.Text
            Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\Belritec DDM\Scanners", "Default Scanner", ScannersCMB.Text)
        Catch ex As Exception
            Exit Try
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click

        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub
End Class
