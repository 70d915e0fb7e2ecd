' Main window of a document manager that browses a folder tree, lists documents and runs scanning,
' e-mail, backup, CD burning and property/status editing on the selection. Most actions take the
' selected tree node's folder path and read each selected list row's file path from sub-item 5.
' Each document has a sidecar .dat file, with the same path but a .dat extension, that AddDatInfo
' creates on first use and then edits or appends to as an activity log. On load a password file is
' decoded and can prompt for a password before the tree is built in Shown; settings are loaded in
' the constructor and saved when the form closes.
#Region "Imports"
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Text
Imports Microsoft.Win32
#End Region

Partial Public Class DDM
    Inherits Form

    'Global variables
    Dim dialogTitle As String = "Belritec Document Manager"
    Dim pdataPath As String = ""
    ''' <summary>
    ''' Window handle of the Backup form last shown, used so a second click brings that window
    ''' forward instead of opening another one.
    ''' </summary>
    Private childBackup As IntPtr


#Region "Global error handler"
    ''' <summary>
    ''' Appends a timestamp, the exception message and the inner exception to a log file in exeDir
    ''' for any exception that reaches the AppDomain unhandled.
    ''' </summary>
    Private Sub GLobalerrorhandler(ByVal sender As Object, ByVal args As _
                        UnhandledExceptionEventArgs)
        Dim e As Exception = DirectCast(args.ExceptionObject, Exception)
        Using sw As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Path.Combine(exeDir, "mironix.log"), True)
            sw.WriteLine(Now.ToString())
            sw.WriteLine("Message: " + e.Message.ToString())
            sw.WriteLine()
            sw.WriteLine()
            If e.InnerException IsNot Nothing Then
                sw.WriteLine("InnerException: " + e.InnerException.ToString())
            Else
                sw.WriteLine("InnerException: ")
            End If
            sw.WriteLine()
            sw.WriteLine()
            sw.Close()
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' The unhandled-exception handler is attached before InitializeComponent so designer-time
    ''' failures are also logged; settings are read last, after exeDir is known.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GLobalerrorhandler
        InitializeComponent()
        exeDir = Application.StartupPath()
        '// Vendor key placeholder: supply the licensed key value.
        EZTwain.SetVendorKey("Belritec Enterprises Inc.", 0)
        GetSettings(True)

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim searchstring As String = TextBox1.Text
        ' An empty box does nothing, so a search only runs for non-empty text.
        If IsNothing(searchstring) = False AndAlso searchstring <> "" Then
            DdmTree1.Search(searchstring)
        End If
    End Sub

    Private Sub TextBox1_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter in the search box runs the same search as the button.
            Button1.PerformClick()
        End If
    End Sub

    Private Sub TSB_Backup_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Backup.Click
        Dim selectedNode As TreeNode = DdmTree1.SelectedNode
        ' The Backup form is built from the node's full path before the existing-window check, so
        ' a new instance is created even when the old one is only brought forward.
        Dim Backup As New Backup(selectedNode.FullPath)
        ' FromHandle returns Nothing once the earlier Backup form has been closed, which lets a
        ' fresh one open.
        If Control.FromHandle(childBackup) Is Nothing = False Then
            Control.FromHandle(childBackup).BringToFront()
            Exit Sub
        End If
        childBackup = Backup.Handle
        Backup.Show()
    End Sub

    Private Sub TSB_Email_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Email.Click
        Email()
    End Sub

    ''' <summary>
    ''' Two delivery paths: with the SMTP setting the resolved paths go to EmailControl as an array;
    ''' otherwise each one becomes a MAPI attachment and the mail client's compose window opens.
    ''' Either way each selected document's .dat file gets a "Document E-mailed" entry.
    ''' </summary>
    Private Sub Email()
        If My.Settings.emailusesmtp Then
            Dim totalemails(DdmListView1.SelectedItems.Count - 1) As String
            Dim v As Integer
            For v = 0 To DdmListView1.SelectedItems.Count - 1
                Dim a As String = DdmListView1.SelectedItems.Item(v).SubItems(5).Text
                ' A .dlf entry is a link file; GetDLFName replaces the path with the target path
                ' read from its first line, so the real document is sent.
                If a.Substring(Len(a) - 3, 3).ToUpper = "DLF" Then
                    GetDLFName(a)
                End If
                totalemails(v) = a
                ' The .dat path comes from the list's own path, not the resolved one, so the log
                ' entry lands beside the .dlf link rather than its target.
                AddDatInfo(DdmListView1.SelectedItems.Item(v).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems.Item(v).SubItems(5).Text), ".dat"), 0, "Document E-mailed")
            Next
            Dim emailCheck As New EmailControl(totalemails)
            emailCheck.ShowDialog()
        Else
            Dim ml As New SendFileTo.MAPI

            For Each selectedListViewItem As ListViewItem In DdmListView1.SelectedItems
                Dim a As String = selectedListViewItem.SubItems(5).Text
                If a.Substring(Len(a) - 3, 3).ToUpper = "DLF" Then
                    GetDLFName(a)
                End If
                ml.AddAttachment(a)
                AddDatInfo(selectedListViewItem.SubItems(5).Text.Replace(Path.GetExtension(selectedListViewItem.SubItems(5).Text), ".dat"), 0, "Document E-mailed")
            Next

            ml.SendMailPopup("", "")
        End If

    End Sub

    Private Sub UseScannerBedToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TSB_USE_SCANNER_BED.Click
        ' Mode 0 here and mode 1 in the feeder handler are the only difference between the two
        ' scan commands.
        Dim scan As New Scan(0, DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        scan.ShowDialog()
        ' The list is refreshed before logging so the newly scanned file is present; the entry
        ' goes to whichever item is first in the selection after the refresh.
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If scan.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            AddDatInfo(DdmListView1.SelectedItems.Item(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems.Item(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
        End If

    End Sub

    Private Sub CopyToCDToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToCDToolStripMenuItem.Click
        ' Files are gathered in a temporary subfolder of the selected folder, burned, and the
        ' subfolder is then deleted with all its contents.
        Dim TempFolderPath = Path.Combine(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), "DDMTempBurnFolder")
        If My.Computer.FileSystem.DirectoryExists(TempFolderPath) = False Then MkDir(TempFolderPath)
        BurnFilesToCD(TempFolderPath)
        Try
            My.Computer.FileSystem.DeleteDirectory(TempFolderPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
            MsgBox("Unable to remove Burn Folder")
        End Try

    End Sub

    Private Sub AttachToEmailToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AttachToEmailToolStripMenuItem.Click
        TSB_Email.PerformClick()
    End Sub

    Private Sub UseDocumentFeederToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles TSB_USE_DOC_FEEDER.Click
        Dim scan As New Scan(1, DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        scan.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If scan.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            AddDatInfo(DdmListView1.SelectedItems.Item(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems.Item(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
        End If

    End Sub

    Private Sub UpdateManagerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UpdateManagerToolStripMenuItem.Click
        Dim updateform As New UpdateManager
        updateform.ShowDialog()
    End Sub

    ''' <summary>
    ''' Settings are written only here, once the window has closed.
    ''' </summary>
    Private Sub DDM_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveSettings()
    End Sub

    Private Sub DDM_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                TSB_Help.PerformClick()
            Case Keys.F2
                If TSB_New_Cabinet.Visible Then TSB_New_Cabinet.PerformClick()
            Case Keys.F3
                If TSB_New_Drawer.Visible Then TSB_New_Drawer.PerformClick()
            Case Keys.F4
                ' F4 is ignored while Alt is held, so Alt+F4 still closes the window instead of
                ' creating a folder.
                If e.Modifiers <> Keys.Alt Then If TSB_New_Folder.Visible Then TSB_New_Folder.PerformClick()
            Case Keys.F5
                DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            Case Keys.F6
                If TSB_File.Visible Then Rename_LVW.PerformClick()
            Case Keys.F7
                If TSB_Copy.Visible Then CopyToLocation_LVW.PerformClick()
            Case Keys.F8
                If TSB_Email.Visible Then TSB_Email.PerformClick()
            Case Keys.F9
                PropertiesToolStripMenuItem.PerformClick()
            Case Keys.F10
                ' Mono opens no folder itself; on Linux the desktop's opener (xdg-open) does.
                If Path.DirectorySeparatorChar = "/"c Then
                    Process.Start("xdg-open", """" & DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & """")
                Else
                    Process.Start(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
                End If
            ' e.Control is a Boolean, so the case value is Keys.C And -1, which is Keys.C, when
            ' Ctrl is held and 0 otherwise; KeyCode carries no modifier bits, so only Ctrl+C
            ' matches. The same holds for X and V below.
            Case Keys.C And e.Control
                CopyToClipboardToolStripMenuItem.PerformClick()
            Case Keys.X And e.Control
                TSB_Cut.PerformClick()
            Case Keys.V And e.Control
                TSB_Paste.PerformClick()
            Case Else
                Exit Select
        End Select
    End Sub

    Private Sub DDM_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Without the password file the form closes before it is shown.
        Dim pwfile As String = Path.Combine(exeDir, "DDSPW.DAT")
        If My.Computer.FileSystem.FileExists(pwfile) = False Then
            MsgBox("The Document Manager has detected missing security information." & vbCrLf _
                   & vbCrLf _
                   & "To regain access to the DDM, an administrator of the Belritec Tax Software " _
                   & "will have to re-establish the password protection.", vbExclamation, "DDM Alert!")
            Me.Close()
            Exit Sub
        End If
        '// the initialization of the variables is important for preserving
        '// the encoded byte values in the array when rading from a file
        Dim ff As Integer = FreeFile()
        FileOpen(ff, pwfile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        ' The buffer is sized to the file length so FileGet reads the whole file into the string.
        Dim in_array As String = New String(" ", LOF(ff))
        FileGet(ff, in_array)
        FileClose(ff)
        '// instance of the Encoding object that contains options
        '// the actual bytes are obtained through the GetBytes method
        Dim encode As Encoding = Encoding.Default
        Dim byte_array As Byte() = encode.GetBytes(in_array)
        ' The bytes are shifted up by one so loop index i is also the 1-based character position,
        ' with a seed of 0 in slot 0.
        Dim loadarray(0 To byte_array.GetUpperBound(0) + 1) As Byte
        byte_array.CopyTo(loadarray, 1)
        loadarray(0) = 0 '// our initial seed

        Dim result(0 To loadarray.GetUpperBound(0)) As Byte
        result(0) = 0

        Dim i As Integer
        ' Each byte is shifted back by its position, subtracting for even positions and adding for
        ' odd ones; e.g. a byte of 70 becomes 71 at position 1 and 68 at position 2. A zero input
        ' or zero result ends the string.
        For i = 1 To 256
            If loadarray(i) Mod 256 = 0 Then
                Exit For
            End If

            If i Mod 2 = 0 Then
                result(i) = (loadarray(i) - i) Mod 256
            Else
                result(i) = (loadarray(i) + i) Mod 256
            End If

            If result(i) = 0 Then
                Exit For
            End If

        Next i

        ' The decoded bytes are moved back to zero-based positions before conversion to text.
        For i = 0 To result.GetUpperBound(0) - 1
            byte_array(i) = result(i + 1)
        Next

        Dim load_code As String = encode.GetString(byte_array)

        ' i ends at the index of the first zero byte, which is the decoded string's length.
        For i = 0 To 255
            If byte_array(i) = 0 Then
                Exit For
            End If
        Next

        ' With a zero-length result no prompt is shown; otherwise any non-zero result from the
        ' password dialog closes the main form.
        If i > 0 Then
            Dim thePassword As New DDMPassword(load_code.Substring(0, i))
            thePassword.ShowDialog()
            If thePassword.GetResult() <> 0 Then
                Me.Close()
                Exit Sub
            End If
        End If

    End Sub

    Private Sub DDM_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        ' Clearing the list's move flag when the window loses focus stops a pending move from
        ' carrying over.
        DdmListView1.moveFlag = False
    End Sub

    Private Sub DDM_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' The registry value is the default starting folder; command-line arguments override it
        ' only when there are at least two.
        DdmTree1.BuildTree(dataPath)
        Dim searchFolder As String = CStr(Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM", "SearchFolder", ""))
        Dim allArgs As String() = My.Application.CommandLineArgs.ToArray
        If allArgs.Count Then
            If allArgs.Count > 1 Then
                searchFolder = allArgs(0)
                ' A path rooted with a single backslash gets the drive of exeDir prepended, e.g.
                ' exeDir C:\App and \Clients give C:\Clients; UNC paths starting with \\ are left
                ' alone.
                If (searchFolder.StartsWith("\") And Not searchFolder.StartsWith("\\")) Then
                    searchFolder = Path.GetPathRoot(exeDir).TrimEnd("\") + searchFolder
                End If
                ' Upper-casing both sides and removing dataPath turns the argument into a path
                ' relative to the tree's root.
                searchFolder = searchFolder.ToUpper.Replace(dataPath.ToUpper, "")
                If allArgs.Count > 3 Then
                    preparerName = allArgs(3)
                End If
            End If
        End If

        If searchFolder <> Nothing Then DdmTree1.selectTreeNodeFromPath(searchFolder)

        ' Command() returns the whole argument string, so this only matches when UPDATE is the
        ' sole argument.
        If Command() = "UPDATE" Then
            Dim updateform As New UpdateManager
            updateform.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the ByRef filename with the target path from the file's first line, keeping what
    ''' follows the start of the path. With a colon at 0-based index k, Mid starts at 1-based k,
    ''' which is the drive letter; e.g. in "xxC:\a" the colon is at 3 and Mid from 3 gives "C:\a". A
    ''' UNC path is kept from its leading backslashes.
    ''' </summary>
    Sub GetDLFName(ByRef filename)
        Dim a As Long = FreeFile()
        Dim found As Integer
        FileOpen(a, filename, OpenMode.Input)
        Dim linedata As String = LineInput(a)
        FileClose(a)
        found = linedata.IndexOf(":")
        If found > 0 Then
            filename = Mid(linedata, found)
        ElseIf linedata.IndexOf("\\") < 0 Then
            ' A Linux path: the extension runs up to its leading "/".
            filename = Mid(linedata, linedata.IndexOf("/") + 1)
        Else
            found = linedata.IndexOf("\\")
            filename = Mid(linedata, found + 1)
        End If
    End Sub

    ''' <summary>
    ''' Creates the .dat file with a description line and a "New File" line if missing.
    ''' DAT_DESCRIPTION replaces the second comma field and DAT_STATUS replaces the third field of
    ''' the description line. DAT_VERIFY does nothing after the create step, and any other action
    ''' appends a message, timestamp and user line.
    ''' </summary>
    Public Sub AddDatInfo(ByVal datFile As String, ByVal datAction As Long, ByVal datMSG As String)
        Dim ff As Long = FreeFile()
        Dim dateFormat As String = "M-d-yyy hh:mm:ss"
        Dim lineIndex As Long = 0
        Dim datLines(-1) As String

        If My.Computer.FileSystem.FileExists(datFile) = False Then
            FileOpen(ff, datFile, OpenMode.Append)
            WriteLine(ff, "Description", "Right click and go to Properties to enter Description", "")
            WriteLine(ff, "New File", DateTime.Now.ToString(dateFormat), Environment.UserName)
            FileClose(ff)
        End If

        Select Case datAction
            Case DAT_DESCRIPTION
                ff = FreeFile()
                FileOpen(ff, datFile, OpenMode.Input)
                Do While Not EOF(ff)
                    ReDim Preserve datLines(UBound(datLines) + 1)
                    datLines(UBound(datLines)) = LineInput(ff)
                Loop
                FileClose(ff)
                ' A first line starting with Chr(1) is skipped, so the description is then taken
                ' to be on the second line.
                If datLines(lineIndex).StartsWith(Chr(1)) Then
                    lineIndex += 1
                End If
                datLines(lineIndex) = datLines(lineIndex).Split(",")(0) & ", """ & datMSG & """, " & datLines(lineIndex).Split(",")(2)
                ff = FreeFile()
                FileOpen(ff, datFile, OpenMode.Output, OpenAccess.Default, OpenShare.LockWrite)
                For lineNumber As Integer = 0 To UBound(datLines)
                    PrintLine(ff, datLines(lineNumber))
                Next
                FileClose(ff)
            Case DAT_STATUS
                ff = FreeFile()
                FileOpen(ff, datFile, OpenMode.Input)
                Do While Not EOF(ff)
                    ReDim Preserve datLines(UBound(datLines) + 1)
                    datLines(UBound(datLines)) = LineInput(ff)
                Loop
                FileClose(ff)
                If datLines(lineIndex).StartsWith(Chr(1)) Then
                    lineIndex += 1
                End If
                ' If only the Chr(1) line exists, the array is grown so the description slot
                ' exists, and a default description line is written with the status in it.
                If UBound(datLines) < lineIndex Then
                    ReDim Preserve datLines(lineIndex)
                End If
                If IsNothing(datLines(lineIndex)) Then
                    datLines(lineIndex) = """Description"", ""Right click and go to Properties to enter Description"", """ & datMSG & """"
                Else
                    datLines(lineIndex) = datLines(lineIndex).Split(",")(0) & ", " & datLines(lineIndex).Split(",")(1) & ",""" & datMSG & """"
                End If
                ff = FreeFile()
                FileOpen(ff, datFile, OpenMode.Output, OpenAccess.Default, OpenShare.LockWrite)
                For lineNumber As Integer = 0 To UBound(datLines)
                    PrintLine(ff, datLines(lineNumber))
                Next
                FileClose(ff)
            Case DAT_VERIFY
            Case Else
                ff = FreeFile()
                FileOpen(ff, datFile, OpenMode.Append)
                WriteLine(ff, datMSG, DateTime.Now.ToString(dateFormat), Environment.UserName)
                FileClose(ff)
        End Select
    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("Please select exactly one document.", vbExclamation, "Invalid Selection")
        Else
            Dim statusList() As String
            Dim propertiesForm As DisplayProperties
            Dim selectedFile As String = DdmListView1.SelectedItems(0).SubItems(5).Text
            Dim statusText As String
            ' A positive CheckPassword result cancels the dialog.
            Dim passwordResult As Long = CheckPassword(selectedFile)
            If passwordResult > 0 Then
                Exit Sub
            End If
            ' The DAT_VERIFY call only makes sure the .dat file exists before DisplayProperties
            ' opens it.
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), DAT_VERIFY, "")
            propertiesForm = New DisplayProperties(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"))
            propertiesForm.ShowDialog()
            ReDim statusList(0)
            StatusToolStripMenuItem.DropDownItems.Clear()
            Dim statusLines() As String
            ' The Status menu is rebuilt from DocumentStatus.txt, with an empty entry in slot 0
            ' and the lines moved up by one. The last split piece is dropped, so
            ' "Open\r\nClosed\r\n" gives "", "Open", "Closed". Without the file the menu holds
            ' only the empty entry.
            If My.Computer.FileSystem.FileExists(Path.Combine(Application.StartupPath, "DocumentStatus.txt")) Then
                statusText = My.Computer.FileSystem.ReadAllText(Path.Combine(Application.StartupPath, "DocumentStatus.txt"))
                statusLines = Split(statusText, vbCrLf)
                ReDim statusList(statusLines.GetUpperBound(0))
                statusList(0) = ""
                Array.Copy(statusLines, 0, statusList, 1, statusLines.Length - 1)
            End If
            For Each statusItem As String In statusList
                StatusToolStripMenuItem.DropDownItems.Add(statusItem)
            Next
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub

    Private Sub StatusToolStripMenuItem_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles StatusToolStripMenuItem.DropDownItemClicked
        If DdmListView1.SelectedItems.Count <> 0 Then
            ' The stored status is the clicked item's menu index as text, so 0 is the empty entry
            ' and 1 is the first line of DocumentStatus.txt. Only the first selected document is
            ' updated.
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), DAT_STATUS, CStr(StatusToolStripMenuItem.DropDownItems.IndexOf(e.ClickedItem)))
        End If
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub TSB_Copy_ButtonClick(sender As System.Object, e As System.EventArgs) Handles TSB_Copy.ButtonClick
        ' The split button's main part copies to the clipboard, the same as the Ctrl+C shortcut.
        CopyToClipboardToolStripMenuItem.PerformClick()
    End Sub

End Class
