' Handles the document list's actions for the main form. These include burning selected files to
' disc through IMAPI2, setting or clearing per-file passwords recorded in companion .dat files,
' merging two PDFs with the PDF library, starting the scanner, signing and update tools, and
' opening portal upload, download and login dialogs keyed by PortalCalledBy. Most actions read the
' full path of the selected list item from its SubItems(5) and then reload the list from the
' tree's selected node. Many menu items only forward to a toolbar button or another menu item with
' PerformClick, so each action's logic lives in one handler. Portal login state is shared through
' portalUserName, portalLogin and the text of LogInOutLink.
Imports DocumentManager.PortalService
Imports System.Web.HttpUtility
Imports DocumentManager.DebenuPDFLibraryDLL1011
Imports System.ServiceModel
Imports DocumentManager.Encryption64
Imports System.ServiceModel.Description
Imports System.Runtime.InteropServices
Imports Google.Apis.Gmail.v1.Data
Imports Google.Apis.Gmail.v1
Imports Google.Apis.Services
Imports Google.Apis.Util.Store
Imports IMAPI2.Interop
Imports IMAPI2FS

Partial Public Class DDM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to PDFLibrary.UnlockKey in PDFMergeFiles before the library loads or merges any file.
    ''' </summary>
    Public Const LicenseKey As String = "YOUR_PDF_LIBRARY_LICENSE_KEY"

    ''' <summary>
    ''' Tells UploadToPortal and DownloadFromPortal which action opened them: login, or an upload or
    ''' download for the client, public or private area.
    ''' </summary>
    Public Enum PortalCalledBy
        Login
        UploadClient
        DownloadClient
        DownloadPublic
        DownloadPrivate
        UploadPrivate
        UploadPublic
    End Enum

    ''' <summary>
    ''' Passed to TypePassword and TypePassword.hasPassword to select the format-specific password
    ''' handling; the numbering starts at 1.
    ''' </summary>
    Public Enum FileType
        PDF = 1
        DOC = 2
        XLS = 3
    End Enum

    ' copies the selected files to makefolder on CD drive
    Private Sub BurnFilesToCD(ByVal makeFolder As String)
        Dim master As MsftDiscMaster2 = New MsftDiscMaster2Class()
        Dim recorder As MsftDiscRecorder2 = New MsftDiscRecorder2Class()
        Dim data As MsftDiscFormat2Data

        Dim rootGuid As Guid = New Guid("2C941FC5-975B-59BE-A960-9A2A262853A5")

        ' No COM activation by CLSID on Mono (it aborts): the interop class that carries rootGuid.
        Dim fsi As MsftFileSystemImage = CType(New MsftFileSystemImageClass(), MsftFileSystemImage)
        ' The format object writes the image; it is tied to the recorder only after
        ' InitializeDiscRecorder has run.
        data = New MsftDiscFormat2DataClass()
        Dim strUniqueRecorderID As String = ""
        Dim intCount As Integer = 0

        ' intCount stays 0, so only the first drive listed by the disc master is used.
        strUniqueRecorderID = master(intCount)
        recorder.InitializeDiscRecorder(strUniqueRecorderID)

        ' ISO9660 is combined with Joliet so the disc stays readable by plain ISO readers while
        ' Joliet keeps long file names.
        fsi.FileSystemsToCreate = FsiFileSystems.FsiFileSystemISO9660 Or FsiFileSystems.FsiFileSystemJoliet

        Dim rootItem As IFsiDirectoryItem = fsi.Root

        data.Recorder = recorder
        data.ClientName = "DDM File Copy"
        ' False leaves the disc open so that later sessions can be appended.
        data.ForceMediaToBeClosed = False

        ' Sizes the image for the media in the drive; it needs the recorder to be initialized
        ' first.
        fsi.ChooseImageDefaults(recorder)

        ' Each selected file is copied into makeFolder first, so the folder added to the image
        ' next already holds them.
        For Each item As ListViewItem In DdmListView1.SelectedItems
            FileCopy(item.SubItems(5).Text, System.IO.Path.Combine(makeFolder, System.IO.Path.GetFileName(item.SubItems(5).Text)))
        Next

        ' With False, the folder's contents go to the root of the disc and no directory named
        ' after makeFolder is created.
        rootItem.AddTree(makeFolder, False)

        ' resultImage is typed Object, so ImageStream is resolved late-bound at run time.
        Dim resultImage As Object = fsi.CreateResultImage()
        Dim rwFileSys As System.Runtime.InteropServices.ComTypes.IStream = resultImage.ImageStream

        ' The media is checked before the recorder; if either check fails, only a message is shown
        ' and the COM release below still runs.
        If (data.IsCurrentMediaSupported(recorder)) Then
            If (data.IsRecorderSupported(recorder)) Then
                Try
                    ' Write errors are shown in a message box and do not skip the release of the
                    ' COM objects.
                    data.Write(rwFileSys)
                Catch ex As Exception
                    MsgBox(ex.Message)
                Finally
                    ' no finally code for now
                End Try


            Else
                MsgBox("Unable to find a writeable drive to burn.", vbExclamation, "Copy To CD")
            End If
        Else
            MsgBox("Unable to find a blank disc to burn to.", vbExclamation, "Copy To CD")
        End If

        ' Release all COM object variables so that they no longer hold a COM 
        ' reference. By definition, the ref count for each of these variables
        ' will go to zero. Once the CLR has run the garbage collector, the 
        ' Runtime Callable Wrapper (RCW) for each COM class will release the 
        ' last COM reference keeping the underlying COM object alive. (Without COM, as on Mono,
        ' there is none to release.)
        If Marshal.IsComObject(rwFileSys) Then Marshal.ReleaseComObject(rwFileSys)
        ' The stream taken from resultImage is released before resultImage itself.
        If Marshal.IsComObject(fsi) Then Marshal.ReleaseComObject(fsi)
        If Marshal.IsComObject(master) Then Marshal.ReleaseComObject(master)
        If Marshal.IsComObject(recorder) Then Marshal.ReleaseComObject(recorder)
        If Marshal.IsComObject(data) Then Marshal.ReleaseComObject(data)
        If Marshal.IsComObject(resultImage) Then Marshal.ReleaseComObject(resultImage)
        resultImage = Nothing
        rootItem = Nothing
        fsi = Nothing
        rwFileSys = Nothing
        master = Nothing
        recorder = Nothing
        data = Nothing
    End Sub

    ''' <summary>
    ''' Drag mode is represented only by which of the two buttons is visible; each click hides the
    ''' clicked button and shows its partner.
    ''' </summary>
    Private Sub TSB_Drag_Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Drag_Off.Click
        ' toggles Drag on or off
        TSB_Drag_Off.Visible = False
        TSB_Drag_On.Visible = True
    End Sub

    Private Sub TSB_Drag_On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Drag_On.Click
        TSB_Drag_Off.Visible = True
        TSB_Drag_On.Visible = False
    End Sub

    ''' <summary>
    ''' Reloads the list from the path of the tree's selected node, so changes made to files on disk
    ''' appear.
    ''' </summary>
    Private Sub RefreshListView()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub PasswordProtectionToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LVWPasswordProtection.Click
        ' Define the item which this applies to
        If (DdmListView1.SelectedItems.Count <> 1) Then
            MsgBox("Please select exactly one document.", vbExclamation, "Invalid Selection")
        Else
            ' Added 09/10/2012: check to see if the file has a password
            Dim result As Long = CheckPassword(DdmListView1.SelectedItems(0).SubItems(5).Text)
            ' CheckPassword returns -1 when no stored password exists and 0 when the stored one
            ' was accepted and cleared; either lets a new password be set, while a positive prompt
            ' result stops here.
            If (result > 0) Then
                Exit Sub ' abort mission
            End If

            ' The upper-cased path's suffix picks the format; for example "Report.Docx" becomes
            ' "REPORT.DOCX" and takes the DOC branch, and unlisted types go to CreateFilePassword.
            If DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".PDF") Then
                Dim dlg2 As New TypePassword(DdmListView1.SelectedItems(0).SubItems(5).Text, FileType.PDF)
                dlg2.ShowDialog()
            ElseIf DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".DOC") Or DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".DOCX") Or DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".DOCM") Then
                Dim dlg As New TypePassword(DdmListView1.SelectedItems(0).SubItems(5).Text, FileType.DOC)
                dlg.ShowDialog()
            ElseIf (DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".XLS") Or DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".XLSX") Or DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".XLSM")) Then
                Dim dlg3 As New TypePassword(DdmListView1.SelectedItems(0).SubItems(5).Text, FileType.XLS)
                dlg3.ShowDialog()
            Else
                ' handles all other document types (future)
                Dim dlg2 As New CreateFilePassword(DdmListView1.SelectedItems(0).SubItems(5).Text)
                dlg2.ShowDialog()
            End If
        End If
        ' Runs on every path, including a rejected selection.
        RefreshListView()
    End Sub

    ' checks to see if the file has a password or not
    Private Function CheckPassword(ByVal filename As String) As Long
        ' The .dat record sits beside the document under the same base name; for example
        ' "C:\Files\a.pdf" gives "C:\Files\a.dat".
        Dim DATFile As String = filename.Replace(System.IO.Path.GetExtension(filename), ".dat")

        ' Stays -1 when there is no .dat file, when it cannot be read, or when its first line
        ' lacks the Chr(1) marker.
        Dim initResult As Long = -1
        If My.Computer.FileSystem.FileExists(DATFile) Then
            ' read in the hash of the password
            Dim thisFile As Long = FreeFile()
            Dim PasswordLine As String = ""
            Try
                FileOpen(thisFile, DATFile, OpenMode.Input)
                If Not EOF(thisFile) Then PasswordLine = LineInput(thisFile)
                FileClose(thisFile)
            Catch ex As Exception
                ' After a read failure, PasswordLine stays empty, so the file is treated as
                ' unprotected.
                MsgBox("Unable to open " & DATFile & ".  Error: " & ex.Message, MsgBoxStyle.Critical, "Access Error")
            End Try

            ' A leading Chr(1) marks a protected file; the whole line goes both to the prompt and
            ' to decryptLine.
            If PasswordLine.StartsWith(Chr(1)) Then
                ' password protected
                Dim passwdDLG As New EnterFilePassword(filename, PasswordLine)
                passwdDLG.ShowDialog()
                initResult = CLng(passwdDLG.GetResult)
                ' A result of 0 means the old password is removed. Each format's Set*Pwd receives
                ' an empty string and the decrypted, trimmed stored password. Then
                ' CreateFilePassword.SetOldPassword updates the record. These dialogs are only
                ' constructed to call those methods and are never shown.
                If initResult = 0 Then
                    ' Upper-casing first makes the match case-insensitive; an extension not listed
                    ' here changes nothing but still returns 0.
                    Select Case System.IO.Path.GetExtension(filename.ToUpper)
                        Case ".PDF"
                            Dim dlgp As New TypePassword(filename, DDM.FileType.PDF)
                            dlgp.SetPDFPwd(filename, "", passwdDLG.decryptLine(PasswordLine).Trim)
                            Dim dlgp2 As New CreateFilePassword(filename)
                            dlgp2.SetOldPassword(filename, "", 1)
                        Case ".DOC", ".DOCX", ".DOCM"
                            Dim dlgw As New TypePassword(filename, DDM.FileType.DOC)
                            dlgw.SetDOCPwd(filename, "", passwdDLG.decryptLine(PasswordLine).Trim)
                            Dim dlgp2 As New CreateFilePassword(filename)
                            dlgp2.SetOldPassword(filename, "", 1)
                        Case ".XLS", ".XLSX", ".XLSM"
                            Dim dlgx As New TypePassword(filename, DDM.FileType.XLS)
                            dlgx.SetXLSPwd(filename, "", passwdDLG.decryptLine(PasswordLine).Trim)
                            Dim dlgp2 As New CreateFilePassword(filename)
                            dlgp2.SetOldPassword(filename, "", 1)
                    End Select
                End If
            End If
        End If

        CheckPassword = initResult
    End Function

    Private Sub ClientUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientUploadTSMI.Click
        ' The client upload dialog opens only when at least one document is selected.
        If DdmListView1.SelectedItems.Count < 1 Then
            MsgBox("Please select at least one document.", vbExclamation, "Invalid Selection")
            Exit Sub
        End If
        Dim dlg As New UploadToPortal(PortalCalledBy.UploadClient)
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' The link text is reset to "Log In", the value LogInOutLink_LinkClicked tests to tell which
    ''' action to take.
    ''' </summary>
    Public Sub LogOutPortal()
        PortalLoginStatusLBL.Text = "Logged out"
        LogInOutLink.Text = "Log In"
        portalUserName = ""
    End Sub

    Private Sub LogInOutLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LogInOutLink.LinkClicked
        ' "Log Out" as the link text means a user is logged in. The half-second wait cursor is
        ' only visual and blocks the UI thread. Any other text opens the portal dialog in Login
        ' mode.
        If LogInOutLink.Text = "Log Out" Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Threading.Thread.Sleep(500)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            LogOutPortal()
            Exit Sub
        End If
        Dim dlg As New UploadToPortal(PortalCalledBy.Login)
        dlg.ShowDialog()
    End Sub

    Private Sub backgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
    End Sub

    ' This event handler deals with the results of the background operation.
    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' -1 maps to no connection, 0 to up to date, and any positive value to updates needed,
        ' which also shows the button and a message; other negative values match no case and leave
        ' the label blank and black.
        Dim result As Long = e.Result
        Dim msg As String = ""
        Dim clr As Color = Color.Black
        Select Case result
            Case -1
                msg = "Unable to connect"
                clr = Color.Black
                GetUpdatesBTN.Visible = False
            Case 0
                msg = "You are up to date"
                clr = Color.Green
                GetUpdatesBTN.Visible = False
            Case Is > 0
                msg = "Updates needed"
                clr = Color.Red
                GetUpdatesBTN.Visible = True
        End Select
        UpdateStatusLBL.Text = msg
        UpdateStatusLBL.ForeColor = clr
        If result > 0 Then MsgBox("There are software updates available.  Please go to File>Update Manager and click the 'Update' button.", vbInformation, "Updates Needed")
    End Sub

    Private Sub GetUpdatesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetUpdatesBTN.Click
        Dim sprocess As Process
        ' TrimEnd keeps a single separator; for example "C:\App\" gives "C:\App\PTCHMGR2.EXE". The
        ' form closes only when Process.Start returned a process.
        sprocess = Process.Start(exeDir.TrimEnd("\") & "\PTCHMGR2.EXE", "MIRONIX.EXE UPDATE")
        If Not IsNothing(sprocess) Then
            Me.Close()
        End If
    End Sub

    Private Sub StatusScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusScreenToolStripMenuItem.Click
        Dim dlg As New DortemexStatus
        dlg.ShowDialog()
        ' Reloads the list after the status dialog closes.
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub UploadJobToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadJobTSMI.Click
        Dim dlg As New DorteMexJob
        dlg.ShowDialog()
    End Sub

    Private Sub HelpSystemF1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpSystemF1ToolStripMenuItem.Click
        TSB_Help.PerformClick()
    End Sub

    Private Sub AddClientBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddClientBTN.Click
        Dim dlg As New AddNewClient
        dlg.ShowDialog()
        ' After a new client is added, the tree is rebuilt and the new folder is selected by its
        ' path relative to dataPath; for example "D:\Data" and "D:\Data\Clients\C100" give
        ' "Clients\C100".
        If dlg.DialogResult = DialogResult.OK Then
            'refresh the tree
            DdmTree1.BuildTree(dataPath)
            DdmTree1.selectTreeNodeFromPath(dlg.addPath.Replace(dataPath.TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar, ""))
        End If
    End Sub

    Private Sub BatchUploadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchUploadToolStripMenuItem.Click
        Dim dlg As New DorteMexBatch
        dlg.ShowDialog()
    End Sub

    Private Sub DownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientDownloadTSMI.Click
        Dim dlg As New DownloadFromPortal(PortalCalledBy.DownloadClient)
        dlg.ShowDialog()
        ' refresh the listview
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub PasswordProtectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordProtectionToolStripMenuItem.Click
        ' This and the forwarders that follow raise another item's Click, so each menu duplicate
        ' shares one handler.
        LVWPasswordProtection.PerformClick()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        TSB_Exit.PerformClick()
    End Sub

    Private Sub LinkDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkDocumentToolStripMenuItem.Click
        TSB_Link_File.PerformClick()
    End Sub

    Private Sub UserScannerBedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserScannerBedToolStripMenuItem.Click
        TSB_USE_SCANNER_BED.PerformClick()
    End Sub

    Private Sub UseDocumentFeederToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseDocumentFeederToolStripMenuItem.Click
        TSB_USE_DOC_FEEDER.PerformClick()
    End Sub

    Private Sub UploadToPortalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPortalToolStripMenuItem.Click
        ClientUploadTSMI.PerformClick()
    End Sub

    Private Sub LVWContextMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LVWContextMenu.Opening
        ' Enable "paste" item if there is something in the clipboard
        If Clipboard.ContainsFileDropList Then
            PasteToolStripMenuItem.Visible = True
        Else
            PasteToolStripMenuItem.Visible = False
        End If

        ' upload to portal
        If DdmTree1.SelectedNode.FullPath.ToUpper.StartsWith("CLIENTS") Then
            UploadToPortalTSMI.Visible = True
            UploadToPrivatePortalTSMI.Visible = False
            UploadToPublicPortalTSMI.Visible = False
        Else
            UploadToPortalTSMI.Visible = False
            UploadToPrivatePortalTSMI.Visible = True
            UploadToPublicPortalTSMI.Visible = True
        End If
    End Sub

    Private Sub MergeFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeFilesToolStripMenuItem.Click
        ' Added 08/15/2012
        If DdmListView1.SelectedItems.Count <> 2 Then
            MsgBox("You may only merge two files at a time.  Please hold the CTRL key and select two files to be merged.", vbExclamation, "Invalid Selection")
            Exit Sub
        End If

        ' Iterate through the selected items and determine which is the primary file
        Dim primaryFile As String
        Dim secondaryFile As String
        For Each item As ListViewItem In DdmListView1.SelectedItems
            If item.Equals(MergeFilesToolStripMenuItem.Tag) Then
                primaryFile = item.SubItems(5).Text
            Else
                ' Only the non-primary item is tested for the PDF extension.
                If System.IO.Path.GetExtension(item.SubItems(5).Text).ToUpper <> ".PDF" Then
                    MsgBox("This action can only be taken on PDF files.", vbExclamation, "Invalid Selection")
                    Exit Sub
                End If
                secondaryFile = item.SubItems(5).Text
            End If
        Next
        ' 0 means the merge failed or was refused, 1 means the primary's bookmarks were used, and
        ' 2 means the secondary had them and served as primary.
        Dim result As Integer = PDFMergeFiles(primaryFile, secondaryFile)

        ' After a successful merge, both originals are deleted, with delete errors ignored. The
        ' merged file is then renamed over the name of whichever file served as primary. For
        ' example, if only b.pdf has bookmarks, the result is 2 and "b2.PDF" becomes "b.pdf".
        If result > 0 Then
            ' Delete the original files
            Try
                My.Computer.FileSystem.DeleteFile(primaryFile)
                My.Computer.FileSystem.DeleteFile(secondaryFile)
            Catch ex As Exception

            End Try

            ' rename temp file to primary file
            If result = 2 Then primaryFile = secondaryFile  ' swap the primary and secondary if necessary
            Try
                ' RenameFile takes only the new file name and keeps the folder of the merged file.
                My.Computer.FileSystem.RenameFile(primaryFile.Replace(System.IO.Path.GetExtension(primaryFile), "2.PDF"), System.IO.Path.GetFileName(primaryFile))
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            End Try
        End If

        RefreshListView()
    End Sub

    Private Sub UseScannerBedToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseScannerBedToolStripMenuItem1.Click
        ' Mode 2 is used for the scanner bed and mode 3 for the feeder. Unless the dialog is
        ' cancelled, a "Document Scanned" entry is added to the document's .dat file, whose name
        ' is derived as in CheckPassword.
        Dim dlg As New Scan(2, DdmListView1.SelectedItems(0).SubItems(5).Text)
        dlg.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        ' Added 09/06/2012 to add a listing to log
        If dlg.DialogResult <> DialogResult.Cancel Then AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
    End Sub

    ' merge files intelligently.  Addeded 8/15/2012
    Private Function PDFMergeFiles(ByVal firstPDF As String, ByVal secondPDF As String) As Integer
        Dim primary As String
        Dim secondary As String

        Dim result As Integer
        Dim swapped As Integer = 0

        ' Loads the library DLL from the application's startup folder and unlocks it before any
        ' file is opened.
        Dim q8 As New PDFLibrary(Application.StartupPath.TrimEnd("\") & "\QuickPDF10.dll")
        Dim unlockStatus As Long
        unlockStatus = q8.UnlockKey(LicenseKey)

        ' Are either encrypted?
        If TypePassword.hasPassword(firstPDF, FileType.PDF) Or TypePassword.hasPassword(secondPDF, FileType.PDF) Then
            MsgBox("Encrypted files cannot be merged.", vbExclamation, "Invalid Selection")
            Return 0
        End If

        ' Which one has the bookmark?
        q8.LoadFromFile(firstPDF, "")
        Dim numBookmarksPrimary As Integer = q8.OutlineCount
        If numBookmarksPrimary > 0 Then
            primary = firstPDF
            secondary = secondPDF
        Else
            q8.LoadFromFile(secondPDF, "")
            Dim numBookmarksSecondary As Integer = q8.OutlineCount
            If numBookmarksSecondary > 0 Then
                primary = secondPDF
                secondary = firstPDF
                swapped = 1
            Else
                primary = firstPDF
                secondary = secondPDF
            End If
        End If

        ' Execute the merge function (uses primary bookmarks)
        result = q8.MergeFiles(primary, secondary, primary.Replace(System.IO.Path.GetExtension(primary), "2.PDF"))
        ' A 0 from MergeFiles is reported with the library's last error code and returned
        ' unchanged.
        If result = 0 Then MsgBox("An error occured during Merge Files.  Error: " & q8.LastErrorCode().ToString(), vbExclamation, "Invalid Selection")
        ' Turns a successful merge with swapped inputs into 2, so the caller renames the right
        ' file.
        If result = 1 And swapped = 1 Then result = 2
        Return result
    End Function

    Private Sub UseDocumentFeederToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseDocumentFeederToolStripMenuItem2.Click
        ' Uses the same flow as the scanner-bed handler, with mode 3 for the document feeder.
        Dim dlg As New Scan(3, DdmListView1.SelectedItems(0).SubItems(5).Text)
        dlg.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If dlg.DialogResult <> DialogResult.Cancel Then AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
    End Sub

    Private Sub UploadToPortalToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPortalTSMI.Click
        ClientUploadTSMI.PerformClick()
    End Sub

    Private Sub TSB_DorteMex_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_DorteMex.DropDownOpening
        ' Only at tree depth 2 or more does the job item name the client folder; at shallower
        ' levels its text is left as it was.
        If DdmTree1.SelectedNode.Level > 1 Then
            UploadJobTSMI.Text = "Process Job For " & DdmTree1.selectedClientFolder()
        End If
    End Sub

    Private Sub GoToWebPortalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoToWebPortalToolStripMenuItem.Click
        ' The Login-mode dialog is built only to read the account number and is never shown.
        Dim dlg As New UploadToPortal(PortalCalledBy.Login)
        Dim AccountNumber As Integer = dlg.GetAccountNumber()

        Dim PortalClient As New PortalServiceSoapClient()
        Dim TheseActions As String = "Authenticate, DomainName"
        Dim Result As String = ""
        Dim objXMLPortal As PortalXML
        Try
            ' The service is asked to authenticate the account and return its domain name; any
            ' exception, or a reply PortalXML cannot parse, ends the handler after a message.
            Result = PortalClient.ServiceEntry(TheseActions, AccountNumber.ToString, "", "", "")
            objXMLPortal = New PortalXML(Result)
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' "/NONE/" as the domain means the account has no portal, so the bad-account message is
        ' shown instead.
        If objXMLPortal.DomainName = "/NONE/" Then
            Dim dlg2 As New BadAccountMessage(AccountNumber.ToString)
            dlg2.ShowDialog()
        Else
            ' Mono hands no address to a browser itself; on Linux the desktop's opener (xdg-open) does.
            Dim opener As String = If(System.IO.Path.DirectorySeparatorChar = "/"c, "xdg-open", Nothing)
            ' With no saved login, the plain login page opens; otherwise the secure page opens
            ' with the user name URL-encoded into the query.
            If portalLogin = "" Then
                If opener Is Nothing Then Process.Start("http://" & objXMLPortal.DomainName.Trim & ".fileportal.example/portal/login.aspx") Else Process.Start(opener, "http://" & objXMLPortal.DomainName.Trim & ".fileportal.example/portal/login.aspx")
            Else
                If opener Is Nothing Then Process.Start("https://" & objXMLPortal.DomainName.Trim & ".fileportal.example/portal/login.aspx?un=" & UrlEncode(portalLogin)) Else Process.Start(opener, "https://" & objXMLPortal.DomainName.Trim & ".fileportal.example/portal/login.aspx?un=" & UrlEncode(portalLogin))
            End If

        End If
    End Sub

    Private Sub PublicUploadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PublicUploadTSMI.Click
        ' Public and private uploads both require at least one selected document.
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select at least one document.", vbExclamation, "Invalid Selection")
            Exit Sub
        End If
        Dim dlg As New UploadToPortal(PortalCalledBy.UploadPublic)
        dlg.ShowDialog()
    End Sub

    Private Sub PrivateUploadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrivateUploadTSMI.Click
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select at least one document.", vbExclamation, "Invalid Selection")
            Exit Sub
        End If
        Dim dlg As New UploadToPortal(PortalCalledBy.UploadPrivate)
        dlg.ShowDialog()
    End Sub

    Private Sub PublicDownloadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PublicDownloadTSMI.Click
        Dim dlg As New DownloadFromPortal(PortalCalledBy.DownloadPublic)
        dlg.ShowDialog()
        ' Both portal downloads reload the list so that fetched files appear.
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub PrivateDownloadTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrivateDownloadTSMI.Click
        Dim dlg As New DownloadFromPortal(PortalCalledBy.DownloadPrivate)
        dlg.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub UploadToPublicPortalTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPublicPortalTSMI.Click
        PublicUploadTSMI.PerformClick()
    End Sub

    Private Sub UploadToPrivatePortalTSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToPrivatePortalTSMI.Click
        PrivateUploadTSMI.PerformClick()
    End Sub

    Private Sub CopyToCDToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToCDToolStripMenuItem1.Click
        CopyToCDToolStripMenuItem.PerformClick()
    End Sub

    Private Sub CustomFoldersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomFoldersToolStripMenuItem.Click
        Dim dlg As New TreeFolderSetup
        dlg.ShowDialog()
    End Sub

    Private Sub EmailToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailToolStripMenuItem1.Click
        Dim dlg As New EmailSetup
        dlg.ShowDialog()
    End Sub

    Private Sub TSB_Sign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Sign.Click
        ' Verifies there is only one file selected, it is a PDF, and attempts to sign it
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("This procedure can only be performed on one document at a time.  Please select a single file.", vbExclamation, "Sign Document")
            Exit Sub
        End If

        If Not DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".PDF") Then
            MsgBox("Only PDF files can have an electronic signature.  Please select a PDF file.", vbExclamation, "Sign Document")
            Exit Sub
        End If

        ' run the sign application
        Dim filename As String = DdmListView1.SelectedItems(0).SubItems(5).Text
        ' The path and a trailing "||" are wrapped in one pair of quotes; for example C:\a b.pdf
        ' is passed as "C:\a b.pdf||".
        Process.Start(System.IO.Path.Combine(Application.StartupPath, "WelraRio.exe"), """" & filename & "||""")
    End Sub

    Private Sub CloseAllBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllBTN.Click
        ' The selection ends on its cabinet. Moving it there first keeps Mono's CollapseAll, which
        ' collapses parents before children, from expanding them again to show a deeper selection.
        Dim cabinetNode As TreeNode = DdmTree1.SelectedNode
        ' Climbs to the node without a Parent; with no selection the loop is skipped and
        ' CollapseAll runs unchanged.
        Do While cabinetNode IsNot Nothing AndAlso cabinetNode.Parent IsNot Nothing
            cabinetNode = cabinetNode.Parent
        Loop
        If cabinetNode IsNot Nothing Then DdmTree1.SelectedNode = cabinetNode
        DdmTree1.CollapseAll()
    End Sub

    Private Sub PrintingReturnsToDDMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintingReturnsToDDMToolStripMenuItem.Click
        ' Mono hands no address to a browser itself; on Linux the desktop's opener (xdg-open) does.
        If System.IO.Path.DirectorySeparatorChar = "/"c Then
            Process.Start("xdg-open", "https://vimeo.com/80366139")
        Else
            Process.Start("https://vimeo.com/80366139")
        End If
    End Sub
End Class
