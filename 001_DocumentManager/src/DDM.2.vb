' Handles the folder tree of the main document window. Selecting a node updates the toolbar, the
' status bar path and the file list. The user can create and rename folders on disk, and each
' node's Text, Name and Tag path are kept in step with the directory. Right-click handling is
' split: MouseDown hides the node menu items, and NodeMouseClick selects the clicked node and
' shows items again by depth. Shared properties at the top expose settings kept in shared backing
' fields, and one of them also forwards its value to DortemexStatus.
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.ServiceModel.Description

Partial Public Class DDM
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Each of these shared properties reads and writes a shared backing field of the same name
    ''' with a "p" prefix, so every DDM instance and any other caller sees one value.
    ''' </summary>
    Public Shared Property extPath() As String
        Get
            Return pExtPath
        End Get
        Set(ByVal value As String)
            pExtPath = value
        End Set
    End Property

    Public Shared Property intOrExt() As Boolean
        Get
            Return pIntOrExt
        End Get
        Set(ByVal value As Boolean)
            pIntOrExt = value
        End Set
    End Property

    Public Shared Property dataPath() As String
        Get
            Return pdataPath
        End Get
        Set(ByVal value As String)
            ' The setter also copies the value into DortemexStatus.dataPath, so both classes hold
            ' the same data path. Writing pdataPath directly would skip this step and leave the
            ' two out of step.
            pdataPath = value
            Global.DorteMex.DortemexStatus.dataPath = value
        End Set
    End Property

    Public Shared Property preparerName() As String
        Get
            Return pPreparerName
        End Get
        Set(ByVal value As String)
            pPreparerName = value
        End Set
    End Property

    Public Shared Property dbfPath() As String
        Get
            Return pdbfPath
        End Get
        Set(ByVal value As String)
            pdbfPath = value
        End Set
    End Property

    Public Shared Property acctNum() As String
        Get
            Return pacctNum
        End Get
        Set(ByVal value As String)
            pacctNum = value
        End Set
    End Property

    Public Shared Property BBSPass() As String
        Get
            Return pBBSPass
        End Get
        Set(ByVal value As String)
            pBBSPass = value
        End Set
    End Property

    ''' <summary>
    ''' This property's backing field is portalLogin, not a "p"-prefixed field like the others.
    ''' </summary>
    Public Shared Property portalUserName() As String
        Get
            Return portalLogin
        End Get
        Set(ByVal value As String)
            portalLogin = value
        End Set
    End Property

    ''' <summary>
    ''' On each selection, the toolbar is reset for the node, the status bar shows the node's tree
    ''' path, and the file list is reloaded from the folder path that DdmTree1 derives from the
    ''' node.
    ''' </summary>
    Private Sub DdmTree1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DdmTree1.AfterSelect
        SetToolStripLevel(e.Node)                       'toolStrip
        FolderPathStatusBar.Text = e.Node.FullPath      'statusbar
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(e.Node))
    End Sub

    ''' <summary>
    ''' Sets which toolbar buttons and menu items are visible or enabled for the selected node, then
    ''' switches the portal items according to whether the node sits under the General branch.
    ''' </summary>
    Private Sub SetToolStripLevel(ByVal tn As TreeNode)
        Dim i As Integer
        Select Case 3
            Case 0
                DocumentsToolStripMenuItem.Enabled = False
                TSB_File.Visible = False
                TSB_Backup.Visible = False
                ToolStripSeparator4.Visible = True
                TSB_Copy.Visible = False
                TSB_Cut.Visible = False
                TSB_Paste.Visible = False
                ToolStripSeparator5.Visible = False
                PortalDropDown.Visible = False
                TSB_Import.Visible = False
                TSB_Link_File.Visible = False
                TSB_Scan.Visible = False
                TSB_Email.Visible = False
                TSB_DorteMex.Visible = True
                UploadJobTSMI.Visible = False
                ToolStripSeparator6.Visible = False
                If TSB_Drag_On.Visible = True Then
                    TSB_Drag_Off.Visible = False
                    TSB_Drag_On.Visible = True
                Else
                    TSB_Drag_Off.Visible = True
                    TSB_Drag_On.Visible = False
                End If
                TSB_Help.Visible = True
                TSB_Exit.Visible = True
            Case 1
                DocumentsToolStripMenuItem.Enabled = False
                TSB_File.Visible = False
                TSB_Backup.Visible = False
                ToolStripSeparator4.Visible = True
                TSB_Copy.Visible = False
                TSB_Cut.Visible = False
                TSB_Paste.Visible = False
                ToolStripSeparator5.Visible = False
                PortalDropDown.Visible = False
                TSB_Import.Visible = False
                TSB_Link_File.Visible = False
                TSB_Scan.Visible = False
                TSB_Email.Visible = False
                TSB_DorteMex.Visible = True
                UploadJobTSMI.Visible = False
                ToolStripSeparator6.Visible = False
                If TSB_Drag_On.Visible = True Then
                    TSB_Drag_Off.Visible = False
                    TSB_Drag_On.Visible = True
                Else
                    TSB_Drag_Off.Visible = True
                    TSB_Drag_On.Visible = False
                End If
                TSB_Help.Visible = True
                TSB_Exit.Visible = True
            Case Else
                DocumentsToolStripMenuItem.Enabled = True
                TSB_File.Visible = True
                TSB_Backup.Visible = False
                ToolStripSeparator4.Visible = True
                TSB_Copy.Visible = True
                TSB_Cut.Visible = True
                TSB_Paste.Visible = True
                ToolStripSeparator5.Visible = True
                PortalDropDown.Visible = True
                TSB_Import.Visible = True
                TSB_Link_File.Visible = True
                TSB_Scan.Visible = True
                TSB_Email.Visible = True
                ToolStripSeparator6.Visible = True
                TSB_DorteMex.Visible = True
                UploadJobTSMI.Visible = False
                ' Leaves the drag toggle as it was: whichever of TSB_Drag_On and TSB_Drag_Off is
                ' visible now stays visible, and the other is hidden, so exactly one shows.
                If TSB_Drag_On.Visible = True Then
                    TSB_Drag_Off.Visible = False
                    TSB_Drag_On.Visible = True
                Else
                    TSB_Drag_Off.Visible = True
                    TSB_Drag_On.Visible = False
                End If
                TSB_Help.Visible = True
                TSB_Exit.Visible = True
        End Select
        ' FullPath is compared in upper case with a trailing separator. "General\Forms" shows the
        ' Public and Private items, while the "General" node itself has no trailing separator and
        ' gets the client upload and download items.
        If Not tn.FullPath.ToUpper.StartsWith("GENERAL\") Then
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
    ''' MouseDown hides all four node menu items on every right-click. Only a click that lands on a
    ''' node re-shows them in NodeMouseClick, so a right-click on empty tree space leaves them
    ''' hidden.
    ''' </summary>
    Private Sub DdmTree1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DdmTree1.MouseDown
        If e.Button.Equals(MouseButtons.Right) Then
            NewFolderForToolStripMenuItem.Visible = False
            RenameToolStripMenuItem1.Visible = False
            DeleteToolStripMenuItem1.Visible = False
            BackupToolStripMenuItem.Visible = False
        End If
    End Sub

    Private Sub DdmTree1_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles DdmTree1.NodeMouseClick
        If e.Button.Equals(MouseButtons.Right) Then
            ' Selecting the node here means the rename, delete and new-folder handlers act on the
            ' node that was right-clicked. This also raises AfterSelect, which refreshes the
            ' toolbar and file list.
            DdmTree1.SelectedNode = e.Node
            NewFolderForToolStripMenuItem.Text = "New Folder for " & e.Node.Text
            RenameToolStripMenuItem1.Text = "Rename " & e.Node.Text
            DeleteToolStripMenuItem1.Text = "Delete " & e.Node.Text
            BackupToolStripMenuItem.Text = "Backup " & e.Node.Text
            ' Root nodes (level 0) offer only New Folder. Any deeper node also offers Rename and
            ' Delete, and Backup stays hidden at every level.
            Select Case e.Node.Level
                Case 0
                    NewFolderForToolStripMenuItem.Visible = True
                    RenameToolStripMenuItem1.Visible = False
                    DeleteToolStripMenuItem1.Visible = False
                    BackupToolStripMenuItem.Visible = False
                Case 1
                    NewFolderForToolStripMenuItem.Visible = True
                    RenameToolStripMenuItem1.Visible = True
                    DeleteToolStripMenuItem1.Visible = True
                    BackupToolStripMenuItem.Visible = False
                Case Else
                    NewFolderForToolStripMenuItem.Visible = True
                    RenameToolStripMenuItem1.Visible = True
                    DeleteToolStripMenuItem1.Visible = True
                    BackupToolStripMenuItem.Visible = False
            End Select
        End If
        Dim i As Integer
    End Sub

    Private Sub TSB_New_Folder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_New_Folder.Click
        Dim strName As String

        ' InputBox returns an empty string when the user cancels, so Cancel and a blank entry both
        ' end the handler without doing anything.
        strName = InputBox("Enter the name for the new folder.", "New Folder")

        If Not String.IsNullOrEmpty(strName) Then
            Dim tn As TreeNode

            ' The duplicate check compares only the selected node's child nodes, ignoring case. If
            ' a match is found, that existing node is selected instead of creating a new one.
            For Each tn In DdmTree1.SelectedNode.Nodes
                If tn.Text.ToUpper = strName.ToUpper Then
                    MsgBox(strName & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                    DdmTree1.SelectedNode = tn
                    Exit Sub        '** end
                End If
            Next

            Try
                ' The directory is created before the node is added, so if MkDir throws, the tree
                ' is left unchanged and only the error message appears.
                MkDir(Path.Combine(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), strName))

                tn = DdmTree1.SelectedNode.Nodes.Add(strName, strName, 0, 0)
                ' The Tag path is built from the parent node while it is still selected. Selecting
                ' the new node only afterwards keeps this path pointing at the parent's folder.
                tn.Tag = Path.Combine(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), strName)
                ' Selecting the new node raises AfterSelect, which shows its (empty) folder in the
                ' list view.
                DdmTree1.SelectedNode = tn
            Catch ex As Exception
                MsgBox("Unable to create folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Folder Error")
            End Try
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The menu item forwards to the toolbar button, and the right-click item forwards to this menu
    ''' item, so all three entry points run TSB_New_Folder_Click.
    ''' </summary>
    Private Sub NewFolderF4ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewFolderF4ToolStripMenuItem.Click
        TSB_New_Folder.PerformClick()
    End Sub

    Private Sub NewFolderForToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewFolderForToolStripMenuItem.Click
        NewFolderF4ToolStripMenuItem.PerformClick()
    End Sub

    Private Sub RenameToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem1.Click
        Dim newName As String
        newName = InputBox("Enter the new name for " & DdmTree1.SelectedNode.Text & ".", "Rename", DdmTree1.SelectedNode.Text)

        If Not String.IsNullOrEmpty(newName) Then
            Try
                ' Builds the sibling path by cutting the node's folder path at its last separator
                ' and adding the new name. For example, "C:\Data\Smith\Letters" with "Mail" checks
                ' "C:\Data\Smith\Mail", which stops a rename onto an existing folder.
                If My.Computer.FileSystem.DirectoryExists(Path.Combine(DdmTree1.getPathFromNode(DdmTree1.SelectedNode).Remove(DdmTree1.getPathFromNode(DdmTree1.SelectedNode).LastIndexOf(Path.DirectorySeparatorChar)), newName)) Then
                    MsgBox("A folder with the new name already exists.  Please try again.", MsgBoxStyle.Critical, "Rename Error")
                    Exit Sub        '** end
                Else
                    My.Computer.FileSystem.RenameDirectory(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), newName)

                    Dim pathTemp As String
                    Dim pathPre As String

                    ' Cuts the stored path after its last separator, then appends the new name.
                    ' For example, "C:\Data\Smith\Letters" becomes "C:\Data\Smith\" and then
                    ' "C:\Data\Smith\Mail".
                    pathTemp = DdmTree1.SelectedNode.Tag.ToString.Remove(DdmTree1.SelectedNode.Tag.ToString.LastIndexOf(Path.DirectorySeparatorChar) + 1)
                    ' Text and Name are updated along with Tag, so that FullPath and key lookups
                    ' of the node reflect the new folder name.
                    DdmTree1.SelectedNode.Tag = pathTemp & newName
                    DdmTree1.SelectedNode.Text = newName
                    DdmTree1.SelectedNode.Name = newName

                    ' The node's tree path is captured before Sort, because sorting can reorder
                    ' siblings. The node is then selected again by that path.
                    pathPre = DdmTree1.SelectedNode.FullPath
                    DdmTree1.Sort()
                    DdmTree1.selectTreeNodeFromTreePath(pathPre)
                End If
            Catch ex As System.IO.IOException
                MsgBox("Unable to rename folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Rename Error")
            Catch ex As Exception
                MsgBox("Unable to rename folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Rename Error")
            End Try
            ' The file list is reloaded whether or not the rename succeeded, using the node's
            ' current folder path.
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub

End Class
