' Runs the main document window. It acts on the documents in the list view (delete, link, e-mail,
' scan, back up, burn), forwards context-menu and key presses to the main menu items, and restores
' window and folder state. Each document action reads the file's full path from the list item's
' SubItems(5) and, after changing files, refreshes the list with ShowFiles on the tree's selected
' folder. The constructor sets exeDir before GetSettings(True) reads the INI file there. The Shown
' handler then reads the tax configuration and command-line arguments, builds the tree and selects
' a node, and FormClosed writes size, maximized state and the selected tree path back for the next
' start.
Imports System.IO
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Text
Partial Public Class DDM
    Inherits System.Windows.Forms.Form

    Private dialogTitle As String = "Fabrikam Document Manager"
    ''' <summary>
    ''' Window handle of the Backup form last shown. It is zero before any is shown, and
    ''' Control.FromHandle returns Nothing for it once that window is gone, which lets
    ''' TSB_Backup_Click open a new one.
    ''' </summary>
    Private childBackup As IntPtr

    ''' <summary>
    ''' Deletes every selected item's file from disk, then refreshes the list. The password check
    ''' runs only against the first selected item's path, and any result above zero cancels the
    ''' whole delete.
    ''' </summary>
    Private Sub DeleteDocumentToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteDocumentToolStripMenuItem.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to delete.", vbExclamation, "Delete Document")
            Exit Sub
        End If


        ' Column 5 of a list item holds the file's full path; every handler here reads it from
        ' there.
        Dim selectedFile As String = DdmListView1.SelectedItems(0).SubItems(5).Text

        Dim passwordResult As Long = CheckPassword(selectedFile)

        If passwordResult > 0 Then Exit Sub

        For Each item As ListViewItem In DdmListView1.SelectedItems
            Dim dmsFileName As String = item.SubItems(5).Text

            ' Paths ending in DLF (any case) are link files. Answering No stops the loop and also
            ' skips the refresh below, so files already deleted stay listed until the next refresh
            ' (F5).
            If dmsFileName.Substring(Len(dmsFileName) - 3, 3).ToUpper = "DLF" Then
                If MsgBox("This will only delete the IDM reference to this file.  The original file will NOT be deleted.  Continue?", vbQuestion + vbYesNo, "Delete Linked File") = vbNo Then Exit Sub
            End If

            ' A failed delete only shows its message, and the loop goes on with the next item.
            Try
                ' Mono has neither the Recycle Bin nor the shell's dialog: the file is deleted.
                My.Computer.FileSystem.DeleteFile(dmsFileName)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next


        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub


    ''' <summary>
    ''' On a right click, shows the PDF-only merge and append items when the item under the pointer
    ''' is a .PDF, and keeps that item in MergeFilesToolStripMenuItem.Tag. That item need not be the
    ''' selected one. Left clicks leave both menu items as they were.
    ''' </summary>
    Private Sub DdmListView1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DdmListView1.MouseClick

        If e.Button.Equals(MouseButtons.Right) Then
            Dim lvwi As ListViewItem = DdmListView1.GetItemAt(e.X, e.Y)
            If lvwi IsNot Nothing AndAlso lvwi.SubItems(5).Text.ToUpper.EndsWith(".PDF") Then
                MergeFilesToolStripMenuItem.Visible = True
                MergeFilesToolStripMenuItem.Tag = lvwi
                AppendToPDFToolStripMenuItem.Visible = True
            Else
                MergeFilesToolStripMenuItem.Visible = False
                AppendToPDFToolStripMenuItem.Visible = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Opening from the context menu runs the same code as a double click on the list.
    ''' </summary>
    Private Sub OpenToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles OpenToolStripMenuItem1.Click
        Call DdmListView1_DoubleClick(DdmListView1, e)
    End Sub

    ''' <summary>
    ''' These handlers, down to PasteToolStripMenuItem_Click, only PerformClick a main menu or
    ''' toolbar item, so each action's code lives in one handler.
    ''' </summary>
    Private Sub RenameToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles RenameToolStripMenuItem2.Click
        RenameDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub RenameToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Rename_LVW.Click
        RenameDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub DeleteToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem2.Click
        DeleteDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub ExportToNewLocationToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExportToNewLocationToolStripMenuItem.Click
        CopyToLocation_LVW.PerformClick()
    End Sub

    Private Sub EmailToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EmailToolStripMenuItem.Click
        AttachToEmailToolStripMenuItem.PerformClick()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        CopyToClipboardToolStripMenuItem.PerformClick()
    End Sub

    Private Sub CutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CutToolStripMenuItem.Click
        TSB_Cut.PerformClick()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        TSB_Paste.PerformClick()
    End Sub

    ''' <summary>
    ''' Writes one link file per chosen file into the selected tree folder; the target itself is not
    ''' copied. The link is named after the target plus ".DLF" and holds the target's extension
    ''' without its dot, then its full path. For example, C:\Docs\a.pdf gives a.pdf.DLF containing
    ''' "pdfC:\Docs\a.pdf", which GetDLFName takes apart again.
    ''' </summary>
    Private Sub TSB_Link_File_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Link_File.Click
        Dim MyOpenFileDialog As New OpenFileDialog

        MyOpenFileDialog.CheckFileExists = True
        MyOpenFileDialog.CheckPathExists = True
        MyOpenFileDialog.Multiselect = True
        MyOpenFileDialog.Title = "Link File"

        If MyOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each fileName As String In MyOpenFileDialog.FileNames
                Dim linkedFileName As String = Path.GetFileName(fileName) & ".DLF"

                ' FreeFile gives a number unused by the legacy file functions. OpenMode.Output
                ' replaces any earlier link of the same name, and Print writes the text with no
                ' line break.
                Dim FileNum As Long = FreeFile() ' Get unused file number.

                ' Create file name and path

                FileOpen(FileNum, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & linkedFileName, OpenMode.Output) ' Open file.
                Print(FileNum, Path.GetExtension(fileName).TrimStart(".") & fileName) ' Write string to file.

                FileClose(FileNum)
            Next
        End If

        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))


    End Sub


    ''' <summary>
    ''' GetSettings(False) reloads only the status list and keeps the current window size. The tree
    ''' is rebuilt, the root reselected and the data path shown only when the dialog's dpcReturn is
    ''' -1.
    ''' </summary>
    Private Sub OptionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OptionToolStripMenuItem.Click

        Dim setupDialog As New SetupOptions

        setupDialog.ShowDialog()

        GetSettings(False)

        If setupDialog.dpcReturn = -1 Then
            DdmTree1.BuildTree(dataPath, dbfPath)
            DdmTree1.SelectedNode = DdmTree1.Nodes(0)
            DataPathStatusBar.Text = dataPath
        End If

    End Sub

    ''' <summary>
    ''' Width and height go under the current user's registry key. The maximized flag goes to
    ''' DMSSetup.INI beside the program as -1 or 0, and the selected node's FullPath is kept as
    ''' SearchFolder for DDM_Shown to reselect.
    ''' </summary>
    Private Sub SaveSettings()

        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Fabrikam Labs\DDM", "Width", Width)
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Fabrikam Labs\DDM", "Height", Height)

        Dim fMax As Long = 0
        If Me.WindowState = FormWindowState.Maximized Then fMax = -1

        WritePrivateProfileString("Dimensions", "Maximized", fMax, Path.Combine(exeDir, "DMSSetup.INI"))

        If IsNothing(DdmTree1.SelectedNode) = False Then Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Fabrikam Labs\DDM", "SearchFolder", DdmTree1.SelectedNode.FullPath)

    End Sub

    ''' <summary>
    ''' Rebuilds the Status menu from DocumentStatus.txt on every call. With onOpen True it also
    ''' restores the window size and maximized state.
    ''' </summary>
    Private Sub GetSettings(ByVal onOpen As Boolean)
        Dim records(0) As String

        Dim savedSize As Long
        Dim maximizedValue As New StringBuilder(512)


        If My.Computer.FileSystem.FileExists(Path.Combine(Application.StartupPath, "DocumentStatus.txt")) Then
            Dim tmpString As String = My.Computer.FileSystem.ReadAllText(Path.Combine(Application.StartupPath, "DocumentStatus.txt"))
            ' Lines split on CR LF. The menu gets a blank first entry, then every piece except the
            ' last. For example, "Open CRLF Closed CRLF" splits to "Open", "Closed", "" and yields
            ' "", "Open", "Closed"; without a final line break the last status would not appear.
            Dim lines() As String = Split(tmpString, vbNewLine)
            ReDim records(lines.GetUpperBound(0))
            records(0) = ""
            System.Array.Copy(lines, 0, records, 1, lines.Length - 1)

            ' Clearing first keeps repeated calls from adding the entries twice.
            StatusToolStripMenuItem.DropDownItems.Clear()
            For Each myDD In records
                StatusToolStripMenuItem.DropDownItems.Add(myDD)
            Next
        End If

        If onOpen Then

            ' Registry.GetValue gives 800 when the value is missing, but Nothing when the key
            ' itself is missing. Nothing converts to 0 and leaves the size unchanged. Whatever is
            ' loaded, the size is then raised to at least 700 by 400.
            savedSize = CType(Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Fabrikam Labs\DDM", "Width", 800), Long)
            If savedSize <> 0 Then Width = savedSize

            savedSize = CType(Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Fabrikam Labs\DDM", "Height", 600), Long)

            If savedSize <> 0 Then Height = savedSize
            If Me.Width < 700 Then Me.Width = 700

            If Me.Height < 400 Then Me.Height = 400

            GetPrivateProfileString("Dimensions", "Maximized", "0", maximizedValue, maximizedValue.Capacity, Path.Combine(exeDir, "DMSSetup.INI"))

            ' Val is -1 for the flag SaveSettings writes, and 0 for the "0" default or non-numeric
            ' text, so only a saved nonzero flag maximizes.
            If CDbl(Val(maximizedValue.ToString.Trim)) Then WindowState = FormWindowState.Maximized


        End If

    End Sub


    ''' <summary>
    ''' Same lookup DDM_Shown uses for the first argument, except that trailing commas are removed
    ''' first.
    ''' </summary>
    Public Sub StartupJump(ByVal SSN As String)
        DdmTree1.selectTreeNodeFromSSN(SSN.TrimEnd(","), True)
    End Sub

#Region " Software Menu Items "

    Private Sub TSB_Exit_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Exit.Click
        Me.Close()
    End Sub

    Private Sub TSB_Help_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Help.Click
        ' The help path is relative, so it resolves against the current directory rather than
        ' exeDir.
        Help.ShowHelp(Me, "..\Help\FabrikamHlp.CHM", HelpNavigator.TopicId, "11439")
    End Sub

    ''' <summary>
    ''' Registered in the constructor for exceptions no handler caught. It appends the message and
    ''' any inner exception's text to drkdms.log in exeDir, with no separator between entries.
    ''' </summary>
    Private Sub GLobalerrorhandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Dim Ex As Exception = CType(args.ExceptionObject, Exception)
        Using writer As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Path.Combine(exeDir, "drkdms.log"), True)
            writer.Write(Ex.Message.ToString())
            If Ex.InnerException IsNot Nothing Then writer.Write(Ex.InnerException.ToString())
            writer.Close()
        End Using
    End Sub

#End Region
    ''' <summary>
    ''' InitializeComponent must come first so the controls exist. exeDir is set before
    ''' GetSettings(True) because that reads DMSSetup.INI from it. An error in the Try block is only
    ''' shown, and startup continues.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.

        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GLobalerrorhandler

        Try
            exeDir = Application.StartupPath
            ' The Scan form (DorteMex.exe) reads the program folder and data path from its DortemexStatus.
            Global.DorteMex.DortemexStatus.exeDir = exeDir
            EZTwain.SetVendorKey("YOUR_VENDOR_NAME", 0)
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

        GetSettings(True)

    End Sub

    ''' <summary>
    ''' Searches the tree only for non-empty text; TextBox1_KeyUp sends Enter here as well.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim searchText As String = TextBox1.Text

        If IsNothing(searchText) = False Then
            If searchText <> "" Then
                DdmTree1.Search(searchText)
            End If

        End If
    End Sub

    Private Sub TextBox1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            Button1.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' A new Backup form for the selected node's path is built on each click, but it is shown only
    ''' when no earlier backup window is still alive. Otherwise the existing window comes to the
    ''' front and the new form is never shown.
    ''' </summary>
    Private Sub TSB_Backup_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Backup.Click
        Dim myBackup As New Backup(DdmTree1.SelectedNode.FullPath)
        If Control.FromHandle(childBackup) Is Nothing Then
            childBackup = myBackup.Handle
            myBackup.Show()
        Else
            Control.FromHandle(childBackup).BringToFront()
        End If

    End Sub


    Private Sub TSB_Email_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Email.Click
        Email()

    End Sub

    ''' <summary>
    ''' Collects all selected documents as attachments of one MAPI message. Link files are resolved
    ''' through GetDLFName, which overwrites dmsFileName with the target path.
    ''' </summary>
    Private Sub Email()
        Dim m As New SendFileTo.MAPI
        For Each item As ListViewItem In DdmListView1.SelectedItems
            Dim dmsFileName As String = item.SubItems(5).Text

            If dmsFileName.Substring(Len(dmsFileName) - 3, 3).ToUpper = "DLF" Then
                GetDLFName(dmsFileName)
            End If

            m.AddAttachment(dmsFileName)
            ' The history entry goes to the .dat named after the listed path, e.g. a.pdf.DLF logs
            ' to a.pdf.dat. It is written before the mail window opens.
            AddDatInfo(item.SubItems(5).Text.Replace(System.IO.Path.GetExtension(item.SubItems(5).Text), ".dat"), 0, "Document E-mailed")
        Next

        m.SendMailPopup("", "")
    End Sub

    ''' <summary>
    ''' Passes 0 to Scan here and 1 in the document feeder handler. After the dialog the list is
    ''' refreshed, and unless it was cancelled, the first item selected after that refresh gets a
    ''' "Document Scanned" entry, so an item must be selected at that point.
    ''' </summary>
    Private Sub UseScannerBedToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TSB_USE_SCANNER_BED.Click
        Dim tmpscan As New Scan(0, DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        tmpscan.ShowDialog()

        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If tmpscan.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
        End If
    End Sub

    ''' <summary>
    ''' Creates DDMTempBurnFolder inside the selected folder and hands it to BurnFilesToCD. The
    ''' folder is then removed with all its contents; if removal fails, only a message is shown.
    ''' </summary>
    Private Sub CopyToCDToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToCDToolStripMenuItem.Click
        Dim tmpPath As String = Path.Combine(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), "DDMTempBurnFolder")

        If Not My.Computer.FileSystem.DirectoryExists(tmpPath) Then
            MkDir(tmpPath)
        End If


        BurnFilesToCD(tmpPath)

        Try
            My.Computer.FileSystem.DeleteDirectory(tmpPath, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
            MsgBox("Unable to remove Burn Folder")
        End Try


    End Sub

    Private Sub AttachToEmailToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AttachToEmailToolStripMenuItem.Click
        TSB_Email.PerformClick()
    End Sub

    ''' <summary>
    ''' Same as the scanner bed handler, but passes 1 to Scan.
    ''' </summary>
    Private Sub UseDocumentFeederToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles TSB_USE_DOC_FEEDER.Click
        Dim tmpscan As New Scan(1, DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        tmpscan.ShowDialog()

        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If tmpscan.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
        End If
    End Sub

    ''' <summary>
    ''' FormClosed fires for every way the form closes, including the Me.Close calls in
    ''' TSB_Exit_Click and DDM_Shown, so settings are saved each time.
    ''' </summary>
    Private Sub DDM_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        SaveSettings()
    End Sub

    Private Sub DDM_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                TSB_Help.PerformClick()
            Case Keys.F4
                NewFolderF4ToolStripMenuItem.PerformClick()
            Case Keys.F5
                DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            Case Keys.F6
                ' F6, F7 and F8 act only while their toolbar items are visible.
                If TSB_File.Visible Then
                    Rename_LVW.PerformClick()
                End If
            Case Keys.F7
                If TSB_Copy.Visible Then
                    CopyToLocation_LVW.PerformClick()
                End If
            Case Keys.F8
                If TSB_Email.Visible Then
                    TSB_Email.PerformClick()
                End If
            Case Keys.F9
                PropertiesToolStripMenuItem.PerformClick()
            Case Keys.F10
                ' Mono opens no folder itself; on Linux the desktop's opener (xdg-open) does.
                If Path.DirectorySeparatorChar = "/"c Then
                    Process.Start("xdg-open", """" & DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & """")
                Else
                    Process.Start(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
                End If
            ' The Boolean e.Control becomes -1 or 0 in the And. With Ctrl held, Keys.C And -1 is
            ' Keys.C and matches the key code; without it the case value is 0 (Keys.None) and
            ' never matches a C press. X and V work the same way.
            Case Keys.C And e.Control
                CopyToClipboardToolStripMenuItem.PerformClick()
            Case Keys.X And e.Control
                TSB_Cut.PerformClick()
            Case Keys.V And e.Control
                TSB_Paste.PerformClick()
        End Select
    End Sub

    Private Sub DDM_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub DDM_LostFocus(sender As Object, e As System.EventArgs) Handles MyBase.LostFocus
        DdmListView1.moveFlag = False
    End Sub

    ''' <summary>
    ''' Restores the folder selection and applies the command-line arguments once the form is on
    ''' screen.
    ''' </summary>
    Private Sub DDM_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' SearchFolder is the tree path SaveSettings stored at the last close; it is Nothing when
        ' no such value exists.
        Dim searchCriteria As String = CType(Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Fabrikam Labs\DDM", "SearchFolder", ""), String)


        ' The config name takes TAXYEAR from its third character on. The relative ".." resolves
        ' against the current directory.
        If My.Computer.FileSystem.FileExists(Path.Combine("..", "cf", "Config." & TAXYEAR.Substring(2))) = True Then
            ReadTaxSetupFile(Path.Combine("..", "cf", "Config." & TAXYEAR.Substring(2)))
        End If

        ' Argument positions: 0 SSN, 1 data path, 2 dbf path, 3 preparer, 4 the second value for
        ' loadSingleClient, 5 "GW" to start DorteMex.
        Dim args() As String = My.Application.CommandLineArgs.ToArray
        If args.Count <> 0 Then
            If args.Count > 1 Then

                dataPath = args(1)
                dataPath = dataPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar 'Forces a trailing slash to be there.

                ' A trailing '#' takes the forced separator off again. For example, "D:\Data#"
                ' becomes "D:\Data#\", then "D:\Data#", then "D:\Data".
                If dataPath.Contains("#") Then
                    dataPath = dataPath.TrimEnd(Path.DirectorySeparatorChar)
                    dataPath = dataPath.TrimEnd("#")
                End If

                ' A path starting with a backslash but no drive gets the program's drive: with
                ' exeDir on C:, "\Data\" becomes "C:\Data\".
                If dataPath.StartsWith("\") Then
                    dataPath = Path.GetPathRoot(exeDir).TrimEnd("\") & dataPath
                End If

                DataPathStatusBar.Text = dataPath.ToUpper

                If args.Count > 2 Then

                    dbfPath = args(2)

                    If args.Count > 3 Then 'Preparer Number?
                        preparerName = args(3)
                        If args.Count > 4 Then

                            ' When the first and fifth arguments both name a client, only that
                            ' client is loaded, and the sub returns here without BuildTree or node
                            ' selection. "GW" in the sixth argument clicks the toolbar button in
                            ' either branch.
                            If args(0) <> "" And args(4) <> "" Then
                                DdmTree1.loadSingleClient(args(0), args(4))
                                ShowHideBTN.Text = "Show"

                                If args.Count > 5 Then
                                    If args(5) = "GW" Then
                                        TSB_DorteMex.PerformClick()
                                    End If
                                End If
                                Exit Sub
                            Else
                                If args.Count > 5 Then
                                    If args(5) = "GW" Then
                                        TSB_DorteMex.PerformClick()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' DoEvents lets pending window messages such as painting run before the tree is built.
            ' With only one argument, dataPath and dbfPath are not set here.
            My.Application.DoEvents()

            DdmTree1.BuildTree(dataPath, dbfPath)

            If args(0) <> "" Then
                searchCriteria = args(0)
                ' Comparing a String with Nothing treats Nothing as "", so these checks skip both
                ' a missing and an empty value.
                If searchCriteria <> Nothing Then
                    DdmTree1.selectTreeNodeFromSSN(searchCriteria, True)
                End If
            Else
                If searchCriteria <> Nothing Then
                    DdmTree1.selectTreeNodeFromTreePath(searchCriteria)
                End If

            End If
        Else

            ' Without arguments the config file is required; when it is missing, the form closes
            ' after the message.
            If My.Computer.FileSystem.FileExists(Path.Combine("..", "cf", "Config." & TAXYEAR.Substring(2))) = True Then
                ReadTaxSetupFile(Path.Combine("..", "cf", "Config." & TAXYEAR.Substring(2)))
                DdmTree1.BuildTree(dataPath, dbfPath)

                If searchCriteria <> Nothing Then
                    DdmTree1.selectTreeNodeFromTreePath(searchCriteria)
                End If
            Else
                MsgBox("The Tax software has not been setup yet.  Please go into the tax software and choose, Tools>Repair Index Files.  1.)Choose Repair All, and then 2.)Replace Current Index.", MsgBoxStyle.Critical, "Setup Error")
                Me.Close()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads the first line of a .DLF link and replaces filename, passed ByRef, with the target
    ''' path by dropping the extension prefix the link handler wrote.
    ''' </summary>
    Public Sub GetDLFName(ByRef filename)
        'Get full file path from .DLF
        Dim FileNum As Long = FreeFile() ' Get unused file number.

        FileOpen(FileNum, filename, OpenMode.Input) ' Open file.
        Dim txt As String

        txt = LineInput(FileNum)

        FileClose(FileNum)

        Dim found As Int32 = txt.IndexOf(":")

        ' The 0-based index of ':' serves as Mid's 1-based start, which lands on the drive letter.
        ' For example, "pdfC:\Docs\a.pdf" has ':' at 4, and Mid from 4 gives "C:\Docs\a.pdf".
        If found > 0 Then
            filename = Mid(txt, found)
        ElseIf txt.IndexOf("\\") < 0 Then
            ' A Linux path: the extension runs up to its leading "/".
            filename = Mid(txt, txt.IndexOf("/") + 1)
        Else
            ' VB strings have no escapes, so "\\" is two backslashes, as a UNC path begins. For
            ' example, "pdf\\srv\share\a.pdf" has it at 3, and Mid from 4 keeps both backslashes.
            found = txt.IndexOf("\\")
            filename = Mid(txt, found + 1)
        End If
    End Sub
End Class
