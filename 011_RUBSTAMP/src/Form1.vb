''' <summary>
''' Captures a signature from the SigPlusNET1 pad and saves it as a .sig file with a bitmap beside
''' it, then closes. The tablet settings LCD, UseCom and ComPort are read from the registry when the
''' form loads. StartCapture applies them to the pad when the form is shown and again after the
''' options dialog, and they are written back to the registry on closing. The target .sig path can
''' come from the first command-line argument; otherwise cmdSaveSig_Click asks for it once and keeps
''' it in saveFileName.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' An empty value means no target yet. It is set from the command line in Form1_Shown or from
    ''' the save dialog, and later saves reuse it.
    ''' </summary>
    Private saveFileName As String = ""
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Puts the pad in state 0, which StartCapture and Form1_FormClosing also do before
        ' reconfiguring or exiting.
        SigPlusNET1.SetTabletState(0)
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        SigPlusNET1.ClearTablet()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdSaveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dialog As SaveFileDialog = New SaveFileDialog
        dialog.Filter = "BMP Files (*.bmp)|*.bmp|JPG Files (*.jpg)|*.jpg|TIF Files (*.tif)|*.tif"
        ' Specify the size of the signature image
        SigPlusNET1.SetImageXSize(300)
        SigPlusNET1.SetImageYSize(90)
        ' Specify the justification mode for the signature image
        SigPlusNET1.SetJustifyMode(5)
        ' FilterIndex is 1-based, so after the dialog the values 1, 2 and 3 select BMP, JPEG and
        ' TIFF in filter order. For example, picking the JPG entry gives 2 and the Jpeg branch.
        dialog.FilterIndex = 1
        Call dialog.ShowDialog()
        ' Cancelling leaves FileName empty, so nothing is saved, but the justify mode is still
        ' reset below.
        If Not dialog.FileName = "" Then
            Dim image As System.Drawing.Image
            If dialog.FilterIndex = 1 Then
                'Save image in BMP format
                image = SigPlusNET1.GetSigImage()
                image.Save(dialog.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
            ElseIf dialog.FilterIndex = 2 Then
                'Save image in JPG format
                image = SigPlusNET1.GetSigImage()
                image.Save(dialog.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            ElseIf dialog.FilterIndex = 3 Then
                'Save image in TIF format
                image = SigPlusNET1.GetSigImage()
                image.Save(dialog.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
            End If
        End If
        ' Sets the justify mode back to 0 so later image calls don't inherit the mode 5 set above.
        SigPlusNET1.SetJustifyMode(0)
    End Sub

    Private Sub cmdSaveSig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveSig.Click
        ' A stroke count of 0 means nothing was drawn, so neither file is written.
        If SigPlusNET1.GetNumberOfStrokes() = 0 Then
            MsgBox("No signature data detected.", MsgBoxStyle.Critical, "No Signature")
            Exit Sub
        End If
        ' The dialog appears only when no path came from the command line or an earlier save, and
        ' it opens in the program folder.
        If saveFileName = "" Then
            Dim dialog As SaveFileDialog = New SaveFileDialog
            dialog.Filter = "SIG Files (*.sig)|*.sig"
            dialog.FilterIndex = 1
            dialog.InitialDirectory = Application.StartupPath
            Call dialog.ShowDialog()
            saveFileName = dialog.FileName
        End If
        ' The name is still empty if the dialog was cancelled, so the handler stops without
        ' writing anything.
        If saveFileName = "" Then Exit Sub
        SigPlusNET1.SetImageXSize(300)
        SigPlusNET1.SetImageYSize(90)
        ' Specify the justification mode for the signature image
        SigPlusNET1.SetJustifyMode(5)
        ' Compression and encryption modes are set to the same values cmdLoadSig_Click uses before
        ' importing.
        SigPlusNET1.SetSigCompressionMode(0)
        SigPlusNET1.SetEncryptionMode(0)
        SigPlusNET1.SetKeyString("0000000000000000")
        Dim image As System.Drawing.Image
        image = SigPlusNET1.GetSigImage()
        ' Only the extension is swapped, so "/sigs/a.sig" gives the bitmap "/sigs/a.BMP" beside the
        ' .sig file.
        image.Save(IO.Path.ChangeExtension(saveFileName, ".BMP"), System.Drawing.Imaging.ImageFormat.Bmp)
        ' The bitmap is written before the .sig export. Closing afterwards also runs
        ' Form1_FormClosing.
        SigPlusNET1.ExportSigFile(saveFileName)
        Me.Close()
    End Sub

    Private Sub cmdLoadSig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SigPlusNET1.GetNumberOfStrokes() = 0 Then
            MsgBox("No signature data detected.", MsgBoxStyle.Critical, "No Signature")
            Exit Sub
        End If
        Dim dialog As OpenFileDialog = New OpenFileDialog()
        ' Specify the filter for SIG files in the dialog box
        dialog.Filter = "SIG Files (*.sig)|*.sig"
        ' Specify the initial index of the filter to apply when the dialog box is displayed
        dialog.FilterIndex = 1

        ' Display the dialog
        Call dialog.ShowDialog()

        ' Load the signature from a file specified in the dialog
        If Not dialog.FileName = "" Then
            ' Specify that data compression should not be used
            SigPlusNET1.SetSigCompressionMode(0)
            ' Specify that data encryption should not be used
            SigPlusNET1.SetEncryptionMode(0)
            SigPlusNET1.SetKeyString("0000000000000000")

            ' A failed import is caught and reported in a message box, and the handler then
            ' continues instead of raising.
            Try
                ' Import the SIG file
                SigPlusNET1.ImportSigFile(dialog.FileName)
            Catch
                MessageBox.Show("Please check your SigCompressionMode and EncryptionMode settings.")
            End Try

            If SigPlusNET1.NumberOfTabletPoints() > 0 Then
            End If
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Resets the pad state, then saves the three settings so Form1_Load can restore them on
        ' the next run. ComPort is stored as text.
        SigPlusNET1.SetTabletState(0)
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\eSig", "LCD", My.Settings.LCD)
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\eSig", "UseCom", My.Settings.UseCom)
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\eSig", "ComPort", My.Settings.ComPort.ToString)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim iData As Long
        ' GetValue returns the 999 default when the value is missing, so a missing value leaves
        ' the current setting unchanged.
        iData = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\eSig", "LCD", 999)
        If Not iData = 999 Then My.Settings.LCD = iData

        iData = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\eSig", "UseCom", 999)
        If Not iData = 999 Then My.Settings.UseCom = iData

        Dim sDat As String = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM\eSig", "ComPort", "999")
        ' Val parses the text written on closing, so "3" becomes 3.
        If Not sDat = "999" Then My.Settings.ComPort = Val(sDat)
    End Sub

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Only the first argument is used, as the .sig path for cmdSaveSig_Click.
        If My.Application.CommandLineArgs.Count > 0 Then saveFileName = My.Application.CommandLineArgs(0)
        StartCapture()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim fSetup As New SetupOptions
        fSetup.ShowDialog()
        ' Re-applies the settings so changes made in the options dialog take effect.
        StartCapture()
    End Sub

    Private Sub StartCapture()
        ' The pad is set to state 0 before the type and port change and to 1 only afterwards, then
        ' any earlier ink is cleared.
        SigPlusNET1.SetTabletState(0)
        Dim TType As Integer
        ' A UseCom of 0 selects type 6, and any other value selects type 0.
        If My.Settings.UseCom = 0 Then TType = 6 Else TType = 0

        SigPlusNET1.SetTabletType(TType) : Dim i As Integer = My.Settings.ComPort
        ' The port is set only for values 1 through 9 with UseCom nonzero. For example, ComPort 3
        ' with UseCom 1 sets port 3, while ComPort 12 leaves the control's port unchanged.
        If (i > 0 And i < 10) And (My.Settings.UseCom) Then SigPlusNET1.SetTabletComPort(i)

        SigPlusNET1.SetTabletState(1)
        SigPlusNET1.ClearTablet()
    End Sub
End Class
