' Drives the main form's folder tree and the actions started from it. Selecting a node refreshes
' the toolbar, the status bar and the file list. Create, rename and delete change the disk first
' and touch the tree only after that step succeeds. Tree nodes map to directories through
' DdmTree1.getPathFromNode, and new root nodes go straight under dataPath, so a node's depth
' decides which commands are offered. Keyboard and right-click menu items forward to the toolbar
' buttons with PerformClick, so each action has one handler, and new Word, Excel and text files
' are created in the selected node's directory.
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Google.Apis.Gmail.v1.Data
Partial Public Class DDM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the command line of a second launch and selects the matching tree node in this
    ''' running window. For example, with exeDir "D:\App\" and dataPath "D:\Data\", the argument
    ''' "\Data\Clients\Smith," becomes "D:\Data\Clients\Smith", then "D:\DATA\CLIENTS\SMITH", then
    ''' "CLIENTS\SMITH".
    ''' </summary>
    Public Sub StartupNextInstance(e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs)
        Dim DdmToSelect As String
        DdmToSelect = ""
        ' With no arguments, or an empty first one, DdmToSelect stays empty and nothing is
        ' selected.
        If e.CommandLine.Count > 0 Then
            If e.CommandLine(0) <> "" Then
                ' Only the first argument is used, and any trailing commas are stripped from it.
                DdmToSelect = e.CommandLine(0).TrimEnd(",")
                ' A path with a single leading backslash is relative to a drive root, so it gets
                ' the drive of exeDir. A UNC path starting with two backslashes is left as it is.
                If DdmToSelect.StartsWith("\") And DdmToSelect.StartsWith("\\") = False Then
                    DdmToSelect = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\") & DdmToSelect
                End If
                ' The path is upper-cased and every occurrence of the upper-cased dataPath is
                ' removed, so the tree receives a path relative to the data root.
                DdmToSelect = DdmToSelect.ToUpper.Replace(dataPath.ToUpper, "")
            End If
        End If
        If DdmToSelect <> Nothing And DdmToSelect <> "" Then
            DdmTree1.selectTreeNodeFromPath(DdmToSelect)
            ' Cycling through Minimized back to Normal brings the window up again even if the user
            ' had minimized it.
            Me.WindowState = FormWindowState.Minimized
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub
    ''' <summary>
    ''' Every selection change, whether by mouse, by the rename and create handlers or by
    ''' selectTreeNodeFromPath, passes through here to keep the toolbar and the file list in step
    ''' with the node.
    ''' </summary>
    Private Sub DdmTree1_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles DdmTree1.AfterSelect
        SetToolStripLevel(e.Node)
        ' FullPath joins node texts with the tree's separator, so the status bar shows the tree
        ' path rather than the disk path.
        Me.FolderPathStatusBar.Text = e.Node.FullPath
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(e.Node))
    End Sub
    ''' <summary>
    ''' Shows or hides commands by node depth. Level 0 is a node made by New Cabinet, level 1 one
    ''' made by New Drawer, and anything deeper one made by New Folder.
    ''' </summary>
    Private Sub SetToolStripLevel(ByVal tn As TreeNode)
        ' Only level 0 can add cabinets and drawers. Levels 1 and below can add folders, and only
        ' levels 2 and below get document, clipboard, import, scan and email commands.
        Select Case tn.Level
            Case 0
                Me.NewCabinetF2ToolStripMenuItem.Enabled = True
                Me.NewDrawerF3ToolStripMenuItem.Enabled = True
                Me.NewFolderF4ToolStripMenuItem.Enabled = False
                Me.DocumentsToolStripMenuItem.Enabled = False
                Me.TSB_New_Cabinet.Visible = True
                Me.TSB_New_Drawer.Visible = True
                Me.TSB_New_Folder.Visible = False
                Me.TSB_File.Visible = False
                Me.TSB_Backup.Visible = True
                Me.ToolStripSeparator4.Visible = True
                Me.TSB_Copy.Visible = False
                Me.TSB_Cut.Visible = False
                Me.TSB_Paste.Visible = False

                Me.ToolStripSeparator5.Visible = False
                Me.PortalDropDown.Visible = False
                Me.TSB_Import.Visible = False
                Me.TSB_Link_File.Visible = False
                Me.TSB_Scan.Visible = False
                Me.TSB_Email.Visible = False
                Me.TSB_DorteMex.Visible = False
                Me.UploadJobTSMI.Visible = False
                Me.ToolStripSeparator6.Visible = False
                ' The Drag_On and Drag_Off buttons swap places: whichever state is showing now is
                ' kept, and afterwards exactly one of the two is visible.
                If Me.TSB_Drag_On.Visible = True Then
                    Me.TSB_Drag_Off.Visible = False
                    Me.TSB_Drag_On.Visible = True
                Else
                    Me.TSB_Drag_Off.Visible = True
                    Me.TSB_Drag_On.Visible = False
                End If
                Me.TSB_Help.Visible = True
                Me.TSB_Exit.Visible = True
            Case 1
                Me.NewCabinetF2ToolStripMenuItem.Enabled = False
                Me.NewDrawerF3ToolStripMenuItem.Enabled = False
                Me.NewFolderF4ToolStripMenuItem.Enabled = True
                Me.DocumentsToolStripMenuItem.Enabled = False
                Me.TSB_New_Cabinet.Visible = False
                Me.TSB_New_Drawer.Visible = False
                Me.TSB_New_Folder.Visible = True
                Me.TSB_File.Visible = False
                Me.TSB_Backup.Visible = True
                Me.ToolStripSeparator4.Visible = True
                Me.TSB_Copy.Visible = False
                Me.TSB_Cut.Visible = False
                Me.TSB_Paste.Visible = False

                Me.ToolStripSeparator5.Visible = False
                Me.PortalDropDown.Visible = False
                Me.TSB_Import.Visible = False
                Me.TSB_Link_File.Visible = False
                Me.TSB_Scan.Visible = False
                Me.TSB_Email.Visible = False
                Me.TSB_DorteMex.Visible = False
                Me.UploadJobTSMI.Visible = False
                Me.ToolStripSeparator6.Visible = False
                If Me.TSB_Drag_On.Visible = True Then
                    Me.TSB_Drag_Off.Visible = False
                    Me.TSB_Drag_On.Visible = True
                Else
                    Me.TSB_Drag_Off.Visible = True
                    Me.TSB_Drag_On.Visible = False
                End If
                Me.TSB_Help.Visible = True
                Me.TSB_Exit.Visible = True
            Case Else
                Me.NewCabinetF2ToolStripMenuItem.Enabled = False
                Me.NewDrawerF3ToolStripMenuItem.Enabled = False
                Me.NewFolderF4ToolStripMenuItem.Enabled = True
                Me.DocumentsToolStripMenuItem.Enabled = True
                Me.TSB_New_Cabinet.Visible = False
                Me.TSB_New_Drawer.Visible = False
                Me.TSB_New_Folder.Visible = True
                Me.TSB_File.Visible = True
                Me.TSB_Backup.Visible = True
                Me.ToolStripSeparator4.Visible = True
                Me.TSB_Copy.Visible = True
                Me.TSB_Cut.Visible = True
                Me.TSB_Paste.Visible = True
                Me.ToolStripSeparator5.Visible = True
                Me.PortalDropDown.Visible = True

                Me.TSB_Import.Visible = True
                Me.TSB_Link_File.Visible = True
                Me.TSB_Scan.Visible = True
                Me.TSB_Email.Visible = True
                Me.ToolStripSeparator6.Visible = True
                ' The DorteMex button and its upload item are hidden at every level.
                Me.TSB_DorteMex.Visible = False
                Me.UploadJobTSMI.Visible = False
                If Me.TSB_Drag_On.Visible = True Then
                    Me.TSB_Drag_Off.Visible = False
                    Me.TSB_Drag_On.Visible = True
                Else
                    Me.TSB_Drag_Off.Visible = True
                    Me.TSB_Drag_On.Visible = False
                End If
                Me.TSB_Help.Visible = True
                Me.TSB_Exit.Visible = True

        End Select
        ' A prefix test on the full tree path, ignoring case, so the cabinet named Clients and
        ' every node under it show the client transfer items instead of the public and private
        ' ones.
        If tn.FullPath.ToUpper.StartsWith("CLIENTS") Then
            ClientDownloadTSMI.Visible = True
            ClientUploadTSMI.Visible = True
            PublicTSMI.Visible = False
            PrivateTSMI.Visible = False
        Else
            ClientDownloadTSMI.Visible = False
            ClientUploadTSMI.Visible = False
            PublicTSMI.Visible = True
            PrivateTSMI.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Creates a top-level directory under dataPath and a matching root node.
    ''' </summary>
    Private Sub TSB_New_Cabinet_Click(sender As Object, e As EventArgs) Handles TSB_New_Cabinet.Click
        Dim newName As String
        newName = InputBox("Enter the name for the new cabinet.", "New Cabinet")
        ' InputBox returns an empty string when the user cancels, so cancel and a blank entry both
        ' do nothing.
        If Not String.IsNullOrEmpty(newName) Then
            Dim TN As TreeNode
            ' Duplicates are checked against root nodes only, ignoring case, and an existing match
            ' is selected instead of being created again.
            For Each TN In DdmTree1.Nodes
                If TN.Text.ToUpper = newName.ToUpper Then
                    MsgBox(newName & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                    DdmTree1.SelectedNode = TN
                    Exit Sub
                End If
            Next
            Try
                ' dataPath is joined by plain concatenation, so it must already end with a
                ' directory separator. The node is added only after MkDir succeeds, so a failed
                ' create leaves the tree unchanged.
                MkDir(dataPath & newName)
                TN = DdmTree1.Nodes.Add(newName)
                DdmTree1.SelectedNode = TN

            Catch ex As Exception
                MsgBox("Unable to create folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Folder Error")
            End Try
        End If
    End Sub
    Private Sub NewCabinetF2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewCabinetF2ToolStripMenuItem.Click
        Me.TSB_New_Cabinet.PerformClick()
    End Sub
    ''' <summary>
    ''' Creates a subdirectory of the selected node's directory and adds a child node. It needs a
    ''' selected node, which the toolbar only allows at level 0.
    ''' </summary>
    Private Sub TSB_New_Drawer_Click(sender As Object, e As EventArgs) Handles TSB_New_Drawer.Click
        Dim newName As String
        newName = InputBox("Enter the name for the new drawer.", "New Drawer")
        If Not String.IsNullOrEmpty(newName) Then
            Dim TN As TreeNode
            ' Only the selected node's direct children are compared, ignoring case, so the same
            ' name may exist under another parent.
            For Each TN In DdmTree1.SelectedNode.Nodes
                If TN.Text.ToUpper = newName.ToUpper Then
                    MsgBox(newName & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                    DdmTree1.SelectedNode = TN
                    Exit Sub
                End If
            Next
            Try
                MkDir(Path.Combine(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), newName))
                ' Name and text are both the new name. Image index 1 marks the node as a drawer,
                ' while folders use 2.
                TN = DdmTree1.SelectedNode.Nodes.Add(newName, newName, 1, 1)
                DdmTree1.SelectedNode = TN
            Catch ex As Exception
                MsgBox("Unable to create folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Folder Error")
            End Try
        End If
    End Sub
    Private Sub NewDrawerF3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewDrawerF3ToolStripMenuItem.Click
        Me.TSB_New_Drawer.PerformClick()
    End Sub
    ''' <summary>
    ''' Same steps as New Drawer, but the child node gets image index 2.
    ''' </summary>
    Private Sub TSB_New_Folder_Click(sender As Object, e As EventArgs) Handles TSB_New_Folder.Click
        Dim newName As String
        newName = InputBox("Enter the name for the new folder.", "New Folder")
        If Not String.IsNullOrEmpty(newName) Then
            Dim TN As TreeNode
            For Each TN In DdmTree1.SelectedNode.Nodes
                If TN.Text.ToUpper = newName.ToUpper Then
                    MsgBox(newName & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                    DdmTree1.SelectedNode = TN
                    Exit Sub
                End If
            Next
            Try
                MkDir(Path.Combine(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), newName))
                TN = DdmTree1.SelectedNode.Nodes.Add(newName, newName, 2, 2)
                DdmTree1.SelectedNode = TN
            Catch ex As Exception
                MsgBox("Unable to create folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Folder Error")
            End Try
        End If
    End Sub
    Private Sub NewFolderF4ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewFolderF4ToolStripMenuItem.Click
        Me.TSB_New_Folder.PerformClick()
    End Sub
    ''' <summary>
    ''' A right press first resets the menu items to show only New Cabinet. If the press lands on a
    ''' node, NodeMouseClick runs afterwards and shows the items for that node; a press on empty
    ''' space keeps just New Cabinet.
    ''' </summary>
    Private Sub DdmTree1_MouseDown(sender As Object, e As MouseEventArgs) Handles DdmTree1.MouseDown
        If e.Button.Equals(MouseButtons.Right) Then
            Me.NewCabinetToolStripMenuItem.Visible = True
            Me.NewDrawerForToolStripMenuItem.Visible = False
            Me.NewFolderForToolStripMenuItem.Visible = False
            Me.RenameToolStripMenuItem1.Visible = False
            Me.DeleteToolStripMenuItem1.Visible = False
            Me.BackupToolStripMenuItem.Visible = False


        End If
    End Sub
    Private Sub DdmTree1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles DdmTree1.NodeMouseClick
        If e.Button.Equals(MouseButtons.Right) Then
            ' Selecting the clicked node first matters because the rename, delete and create
            ' handlers all act on SelectedNode. Setting it also raises AfterSelect, which
            ' refreshes the toolbar and the file list.
            Me.DdmTree1.SelectedNode = e.Node
            Me.NewCabinetToolStripMenuItem.Text = "New Cabinet"
            Me.NewDrawerForToolStripMenuItem.Text = "New Drawer for " & e.Node.Text
            Me.NewFolderForToolStripMenuItem.Text = "New Folder for " & e.Node.Text
            Me.RenameToolStripMenuItem1.Text = "Rename " & e.Node.Text
            Me.DeleteToolStripMenuItem1.Text = "Delete " & e.Node.Text
            Me.BackupToolStripMenuItem.Text = "Backup " & e.Node.Text
            Select Case e.Node.Level
                Case 0
                    Me.NewCabinetToolStripMenuItem.Visible = True
                    Me.NewDrawerForToolStripMenuItem.Visible = True
                    Me.NewFolderForToolStripMenuItem.Visible = False
                    ' The Clients cabinet is compared ignoring case and can never be renamed or
                    ' deleted from this menu.
                    If e.Node.Text.ToUpper = "CLIENTS" Then
                        Me.RenameToolStripMenuItem1.Visible = False
                        Me.DeleteToolStripMenuItem1.Visible = False
                    Else
                        Me.RenameToolStripMenuItem1.Visible = True
                        Me.DeleteToolStripMenuItem1.Visible = True
                    End If
                    Me.BackupToolStripMenuItem.Visible = True
                Case 1
                    Me.NewCabinetToolStripMenuItem.Visible = False
                    Me.NewDrawerForToolStripMenuItem.Visible = False
                    Me.NewFolderForToolStripMenuItem.Visible = True
                    ' A level-1 node whose name is a single character can be deleted but not
                    ' renamed.
                    If e.Node.Text.Length = 1 Then
                        Me.RenameToolStripMenuItem1.Visible = False
                    Else
                        Me.RenameToolStripMenuItem1.Visible = True
                    End If
                    Me.DeleteToolStripMenuItem1.Visible = True
                    Me.BackupToolStripMenuItem.Visible = True
                Case Else
                    Me.NewCabinetToolStripMenuItem.Visible = False
                    Me.NewDrawerForToolStripMenuItem.Visible = False
                    Me.NewFolderForToolStripMenuItem.Visible = True
                    Me.RenameToolStripMenuItem1.Visible = True
                    Me.DeleteToolStripMenuItem1.Visible = True
                    Me.BackupToolStripMenuItem.Visible = True


            End Select

        End If
    End Sub
    ''' <summary>
    ''' Context items forward to the F2, F3 and F4 menu items, which in turn click the toolbar
    ''' buttons, so all three entry points share the same handler.
    ''' </summary>
    Private Sub NewCabinetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewCabinetToolStripMenuItem.Click
        Me.NewCabinetF2ToolStripMenuItem.PerformClick()
    End Sub
    Private Sub NewDrawerForToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewDrawerForToolStripMenuItem.Click
        Me.NewDrawerF3ToolStripMenuItem.PerformClick()
    End Sub
    Private Sub NewFolderForToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewFolderForToolStripMenuItem.Click
        Me.NewFolderF4ToolStripMenuItem.PerformClick()
    End Sub
    ''' <summary>
    ''' Renames the selected node's directory, then updates the node and re-sorts the tree. The
    ''' current name is offered as the default input.
    ''' </summary>
    Private Sub RenameToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem1.Click
        Dim newName As String
        newName = InputBox("Enter the new name for " & DdmTree1.SelectedNode.Text & ".", "Rename", DdmTree1.SelectedNode.Text)
        If Not String.IsNullOrEmpty(newName) Then
            Try
                ' Builds the sibling path by cutting the node's path at its last separator and
                ' appending the new name. For example, "D:\Data\Acme\Tax" renamed to "Letters"
                ' checks "D:\Data\Acme\Letters".
                If My.Computer.FileSystem.DirectoryExists(DdmTree1.getPathFromNode(DdmTree1.SelectedNode).Remove(DdmTree1.getPathFromNode(DdmTree1.SelectedNode).LastIndexOf(Path.DirectorySeparatorChar)) & Path.DirectorySeparatorChar & newName) = True Then
                    MsgBox("A folder with the new name already exists.  Please try again.", MsgBoxStyle.Critical, "Rename Error")
                    Exit Sub
                Else
                    ' RenameDirectory takes only the new name, not a full path, and keeps the
                    ' directory in the same parent.
                    My.Computer.FileSystem.RenameDirectory(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), newName)
                    DdmTree1.SelectedNode.Text = newName
                    DdmTree1.SelectedNode.Name = newName
                    ' The full path is captured after the text change and before sorting. Sort can
                    ' reorder the nodes, and the path lets the renamed node be found and selected
                    ' again.
                    Dim selNodes As String = DdmTree1.SelectedNode.FullPath
                    DdmTree1.Sort()
                    DdmTree1.selectTreeNodeFromPath(selNodes)
                End If
            Catch ex As IO.IOException
                MsgBox("Unable to rename folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Rename Error")
            Catch ex As Exception
                MsgBox("Unable to rename folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Rename Error")
            End Try
            ' Runs after both success and a caught error, so the list shows the directory under
            ' whatever name the node now has. The existing-name case exits before this point.
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub
    ''' <summary>
    ''' Deletes the selected node's directory only when it has no subdirectories and no files.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem1.Click
        Dim allowDelete As String = ""

        If My.Computer.FileSystem.GetDirectories(DdmTree1.getPathFromNode(DdmTree1.SelectedNode)).Count = 0 And My.Computer.FileSystem.GetFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode)).Count = 0 Then
            Try
                ' ThrowIfDirectoryNonEmpty makes the delete fail, and be reported, if something
                ' appeared in the directory after the check. The node is removed only when the
                ' delete succeeds.
                My.Computer.FileSystem.DeleteDirectory(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
                DdmTree1.SelectedNode.Remove()
            Catch ex As Exception
                MsgBox("Unable to delete folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Delete Error")
            End Try
        Else
            MsgBox("To delete " & DdmTree1.SelectedNode.Text & ", you must first delete its subitems.", MsgBoxStyle.Critical, "Delete Is Not Allowed")
        End If

    End Sub
    Private Sub NewWordFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewWordFileToolStripMenuItem.Click
        Dim newFile As String
        Dim oWord As Microsoft.Office.Interop.Word.Application
        Dim oDoc As Microsoft.Office.Interop.Word.Document
        newFile = InputBox("Enter the name for the new Word document.", "New Word Document")
        If newFile = "" Then Exit Sub
        ' The extension test ignores case, so "Report.doc" is kept as is while "Report" becomes
        ' "Report.DOC".
        If Not newFile.ToUpper.EndsWith(".DOC") Then newFile = newFile & ".DOC"

        If My.Computer.FileSystem.FileExists(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile) Then
            MsgBox(newFile & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
            ' On a duplicate, the existing file is highlighted in the list by searching for its
            ' name without the extension.
            Dim LVI As ListViewItem = DdmListView1.FindItemWithText(Path.GetFileNameWithoutExtension(newFile))
            LVI.Selected = True
            DdmListView1.Select()
            Exit Sub
        Else
            Try

                ' Starts Word, adds a blank document, shows it and saves it to the target path.
                ' Word is then left open for the user, and only this form's references are
                ' cleared.
                oWord = New Microsoft.Office.Interop.Word.Application
                oDoc = oWord.Documents.Add()
                oWord.Visible = True
                oDoc.SaveAs(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile)
                oWord = Nothing
                oDoc = Nothing
            Catch ex As FileNotFoundException
                MsgBox("Unable to access Microsoft Word: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
            Catch ex As Exception
                MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
            End Try
            ' Reloads the list so the new file appears; this also runs after a caught error.
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub
    Private Sub NewExcelFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewExcelFileToolStripMenuItem.Click
        Dim newFile As String
        newFile = InputBox("Enter the name for the new Excel spreadsheet.", "New Excel Spreadsheet")
        If newFile = "" Then Exit Sub
        ' Same naming rule as for Word documents: names not already ending in .XLSX, ignoring
        ' case, get that extension.
        If Not newFile.ToUpper.EndsWith(".XLSX") Then newFile = newFile & ".XLSX"

        ' Dir returns an empty string when no normal file matches the path, so a non-empty result
        ' means the file exists.
        If Dir(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile, vbNormal) <> "" Then
            MsgBox(newFile & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
            Dim LVI As ListViewItem = DdmListView1.FindItemWithText(Path.GetFileNameWithoutExtension(newFile))
            LVI.Selected = True
            DdmListView1.Select()
            Exit Sub
        Else
            Try
                Dim oExcel As Microsoft.Office.Interop.Excel.Application
                Dim oBook As Microsoft.Office.Interop.Excel.Workbook
                ' Starts Excel with a new workbook, makes it visible and saves it under the chosen
                ' name. Excel is left running for the user.
                oExcel = New Microsoft.Office.Interop.Excel.Application
                oBook = oExcel.Workbooks.Add

                'makes the Excel application visible
                oExcel.Visible = True
                oBook.SaveAs(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile.TrimEnd("."))

                oExcel = Nothing
                oBook = Nothing
            Catch ex As FileNotFoundException
                MsgBox("Unable to access Microsoft Word: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
            Catch ex As Exception
                MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
            End Try
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub
    ''' <summary>
    ''' Creates an empty text file in the selected node's directory and opens it with the associated
    ''' program.
    ''' </summary>
    Private Sub NewTextFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewTextFileToolStripMenuItem.Click
        Dim newFile As String
        Dim oTextFile As Long
        newFile = InputBox("Enter the name for the new text file.", "New Text File")
        If newFile = "" Then Exit Sub
        If Not newFile.ToUpper.EndsWith(".TXT") Then newFile = newFile & ".TXT"

        If Dir(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile, vbNormal) <> "" Then
            MsgBox(newFile & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
            Dim LVI As ListViewItem = DdmListView1.FindItemWithText(Path.GetFileNameWithoutExtension(newFile))
            LVI.Selected = True
            DdmListView1.Select()
            Exit Sub
        Else
            Try
                ' FreeFile supplies an unused file number. Opening for Output creates the file
                ' empty, and closing it at once releases it before it is opened elsewhere.
                oTextFile = FreeFile()
                FileOpen(oTextFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile, OpenMode.Output)
                FileClose(oTextFile)
                ' Opens the new file in the program associated with its extension (on Linux
                ' through xdg-open).
                If Path.DirectorySeparatorChar = "/"c Then
                    Process.Start("xdg-open", """" & DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile & """")
                Else
                    ' The path is wrapped in quotes so that names containing spaces reach the
                    ' associated program as a single argument.
                    Process.Start("""" & DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & newFile & """")
                End If

            Catch ex As Exception
                MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
            End Try
            ' Refreshes the list so the new text file shows up, even if opening the editor failed.
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub
End Class
