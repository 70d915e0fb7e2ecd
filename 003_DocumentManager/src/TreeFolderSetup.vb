' Lets the user edit a template of client folders in a tree and stores it as DDMFLDRS.CFG under
' DDM.dataPath. On load, LoadTree rebuilds the tree from that file, or builds a default client,
' Tax and tax-year tree when the file is absent. SaveTree writes the tree back as one backslash
' path per node. The context-menu items only forward to the Add, Edit and Remove buttons, which
' stop the root, Tax and its tax-year folder from being renamed or removed. Each node's Name is
' its key and is kept equal to its Text, which the key lookups in LoadTree and EditBTN_Click
' depend on.
Imports System.IO
Public Class TreeFolderSetup

    Private Sub TreeFolderSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Image indexes follow the Add order: 0 cabinet, 1 drawer, 2 folder; every node in this
        ' form is created with index 2.
        Dim myIcons As New ImageList
        With myIcons.Images
            .Add(My.Resources.CABINET_16x16)
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
        End With
        CustTree.ImageList = myIcons

        LoadTree()

    End Sub

    Sub SaveTree()
        ' Both arrays have one slot per node in the tree and are filled in breadth-first order;
        ' nodePath(i) is the saved line for nodeNodes(i).
        Dim nodeTotal As Long = CustTree.GetNodeCount(True)
        Dim nodePath(0 To nodeTotal - 1) As String
        Dim nodeNodes(0 To nodeTotal - 1) As TreeNode
        Dim cnt As Long
        Dim childNode As TreeNode
        Dim nodeText As String

        ' The root is written as a fixed token rather than a client name, so the file describes
        ' the folder layout alone.
        nodePath(0) = "DDMROOTCLIENTNAMEDDM"
        nodeNodes(0) = CustTree.Nodes(0)

        ' x walks the nodes already queued while cnt marks the last filled slot, so each node's
        ' children are appended after it and each path is built from its parent's. Example: root,
        ' Tax and the tax-year folder give DDMROOTCLIENTNAMEDDM, DDMROOTCLIENTNAMEDDM\Tax and
        ' DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>.
        For x As Integer = 0 To CustTree.GetNodeCount(True) - 1
            childNode = nodeNodes(x).FirstNode
            Do Until IsNothing(childNode)
                cnt += 1
                nodeNodes(cnt) = childNode
                nodeText = childNode.Text
                ' The shown year folder is saved as the <CURYEAR> token; LoadTree turns it back
                ' into TAXYEAR.
                If nodeText = DDM.TAXYEAR Then
                    nodeText = "<CURYEAR>"
                End If
                nodePath(cnt) = nodePath(x) & "\" & nodeText
                childNode = childNode.NextNode
            Loop
        Next
        ' CrLf lines, as on Windows: AddNewClient splits the file on vbCrLf.
        File.WriteAllText(Path.Combine(DDM.dataPath, "DDMFLDRS.CFG"), String.Join(vbCrLf, nodePath) & vbCrLf)
    End Sub

    Private Sub LoadTree()
        ' Load the tree or create the default tree if ddmfldrs.cfg doesn't exist
        Dim nodeLines() As String
        Dim parentNode As TreeNode
        Dim rootText As String
        Dim line As String, nodeText As String, childNode As TreeNode
        If My.Computer.FileSystem.FileExists(Path.Combine(DDM.dataPath, "DDMFLDRS.CFG")) Then
            nodeLines = File.ReadAllLines(Path.Combine(DDM.dataPath, "DDMFLDRS.CFG"))
            ' The first segment of each line is this root token and is skipped; the sample client
            ' node takes the root's place while editing.
            rootText = "DDMROOTCLIENTNAMEDDM"
            childNode = CustTree.Nodes.Add("Sample, Joe (6789)", "Sample, Joe (6789)", 2, 2)
            parentNode = childNode
            ' Each line restarts at the root and walks its segments, reusing a child with the same
            ' key or creating one. A line whose parent lines are missing or out of order still
            ' builds its full path, and repeated lines add nothing.
            For Each line In nodeLines
                childNode = parentNode
                For Each nodeText In line.Split("\")
                    If Not nodeText = rootText Then
                        If nodeText = "<CURYEAR>" Then nodeText = DDM.TAXYEAR
                        If childNode.Nodes.ContainsKey(nodeText) Then
                            ' If node exists, update  child node
                            childNode = childNode.Nodes.Find(nodeText, False)(0)
                        Else
                            ' If node does not exist create it and update child node
                            childNode = childNode.Nodes.Add(nodeText, nodeText, 2, 2)
                        End If
                    End If
                Next
            Next
        Else
            ' With no saved file, the default tree holds only the required folders.
            parentNode = CustTree.Nodes.Add("Sample, Joe (6789)", "Sample, Joe (6789)", 2, 2)
            childNode = parentNode.Nodes.Add("Tax", "Tax", 2, 2)
            childNode = childNode.Nodes.Add(DDM.TAXYEAR, DDM.TAXYEAR, 2, 2)
        End If
        CustTree.ExpandAll()
    End Sub

    '-----------------------------------------------------------------
    ' Tree Context Menu
    '-----------------------------------------------------------------
    Private Sub TVWContext_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles TVWContext.Opening
        ' The menu labels assume a node is selected when the menu opens.
        Dim nodeText As String = CustTree.SelectedNode.Text
        AddItem.Text = "Add Folder To " & nodeText
        EditItem.Text = "Edit " & nodeText
        RemoveItem.Text = "Remove " & nodeText
    End Sub

    Private Sub AddItem_Click(sender As System.Object, e As System.EventArgs) Handles AddItem.Click
        ' Forwarding to the buttons keeps each action and its checks in one place.
        AddBTN.PerformClick()
    End Sub

    Private Sub EditItem_Click(sender As System.Object, e As System.EventArgs) Handles EditItem.Click
        EditBTN.PerformClick()
    End Sub

    Private Sub RemoveItem_Click(sender As System.Object, e As System.EventArgs) Handles RemoveItem.Click
        RemoveBTN.PerformClick()
    End Sub

    Private Sub SaveBTN_Click(sender As System.Object, e As System.EventArgs) Handles SaveBTN.Click
        SaveTree()
        ' The data path is wrapped in Chr(34) quotes so a path with spaces reaches fldrmgr.exe as
        ' one argument.
        If AddAllCHK.Checked Then
            ' When add custom folders checked, call the Folder Manager to add the custom folders to each client
            System.Diagnostics.Process.Start(Path.Combine(DDM.exeDir, "fldrmgr.exe"), "CUSTOMFOLDER " & Chr(34) & DDM.dataPath & Chr(34) & " 2014")
        End If
        Me.Close()
    End Sub

    Private Sub EditBTN_Click(sender As System.Object, e As System.EventArgs) Handles EditBTN.Click
        ' Check that Required Folders are not edited
        Dim selectedNode As TreeNode = CustTree.SelectedNode, parentNode As TreeNode = selectedNode.Parent
        ' Level is depth from the root: 0 is the client, 1 its direct folders, 2 the folders
        ' inside those. Protected are the root, a level-1 Tax in any case, and the tax-year folder
        ' directly under Tax.
        Select Case selectedNode.Level
            Case 0
                MsgBox("You cannot edit or remove the required folders.", MsgBoxStyle.Critical, "Remove Not Allowed")
                Exit Sub
            Case 1
                If UCase(selectedNode.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", MsgBoxStyle.Critical, "Remove Not Allowed")
                    Exit Sub
                End If
            Case 2
                ' And evaluates both sides; parentNode is set here because a level-2 node has a
                ' parent.
                If UCase(selectedNode.Text) = DDM.TAXYEAR And UCase(parentNode.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", MsgBoxStyle.Critical, "Remove Not Allowed")
                    Exit Sub
                End If
        End Select
        Dim newFolderName As String = InputBox("Enter the new name for " & CustTree.SelectedNode.Text & ".", "Rename", CustTree.SelectedNode.Text)
        ' InputBox returns an empty string on Cancel, so cancelling changes nothing.
        If Not String.IsNullOrEmpty(newFolderName) Then
            Try
                ' The duplicate check uses the siblings' keys, which is why Name is updated along
                ' with Text below.
                If CustTree.SelectedNode.Parent.Nodes.ContainsKey(newFolderName) Then
                    MsgBox("A folder with the new name already exists.  Please try again.", MsgBoxStyle.Critical, "Rename Error")
                    Exit Sub
                End If
                ' Rename folder in tree
                CustTree.SelectedNode.Text = newFolderName
                CustTree.SelectedNode.Name = newFolderName
                ' Sort reorders the whole tree by text after the rename.
                CustTree.Sort()
            Catch ex As IO.IOException
            End Try
        End If
    End Sub

    Private Sub AddBTN_Click(sender As System.Object, e As System.EventArgs) Handles AddBTN.Click
        Dim newFolderName As String = InputBox("Enter the name for the new folder.", "New Folder")
        If Not String.IsNullOrEmpty(newFolderName) Then
            ' Duplicates are found by comparing texts without case among the selected node's
            ' children; the existing folder is then selected instead.
            For Each eNODE As TreeNode In CustTree.SelectedNode.Nodes
                If eNODE.Text.ToUpper = newFolderName.ToUpper Then
                    MsgBox(newFolderName & " already exists.", MsgBoxStyle.Exclamation, "Folder Error")
                    CustTree.SelectedNode = eNODE
                    Exit Sub
                End If
            Next
            Try
                ' Add folder to tree
                Dim NEWNODE As TreeNode = CustTree.SelectedNode.Nodes.Add(newFolderName, newFolderName, 2, 2)
                ' Selecting the new folder means the next Add nests inside it.
                CustTree.SelectedNode = NEWNODE
            Catch Ex As Exception
            End Try
        End If
    End Sub

    Private Sub RemoveBTN_Click(sender As System.Object, e As System.EventArgs) Handles RemoveBTN.Click
        ' Check that Required Folders are not removed
        Dim selectedNode As TreeNode = CustTree.SelectedNode, parentNode As TreeNode = selectedNode.Parent
        Select Case selectedNode.Level
            Case 0
                MsgBox("You cannot edit or remove the required folders.", MsgBoxStyle.Critical, "Remove Not Allowed")
                Exit Sub
            Case 1
                If UCase(selectedNode.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", MsgBoxStyle.Critical, "Remove Not Allowed")
                    Exit Sub
                End If
            Case 2
                If UCase(selectedNode.Text) = DDM.TAXYEAR And UCase(parentNode.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", MsgBoxStyle.Critical, "Remove Not Allowed")
                    Exit Sub
                End If
        End Select
        ' Only empty folders are removed, so a removal never drops a whole branch at once.
        If selectedNode.Nodes.Count > 0 Then
            MsgBox("You must first remove all sub items under " & selectedNode.Text, MsgBoxStyle.Critical, "Remove Not Allowed")
        Else
            selectedNode.Remove()
        End If
    End Sub

End Class
