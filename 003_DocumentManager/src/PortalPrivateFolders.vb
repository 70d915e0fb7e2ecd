''' <summary>
''' Shows a dialog that builds a folder tree from backslash-separated paths, merging shared segments
''' under one root, and reports the choice through sResult. Upload returns the selected node's full
''' path, and the root is allowed. Cancel, or closing without a choice, yields "\DONTCALL\".
''' </summary>
Public Class PortalPrivateFolders
    Public sResult As String
    Public flist() As String
    Public Sub New(ByVal folderList() As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim newParent As TreeNode = FoldersTVW.Nodes.Add(folderList(0).Split("\")(0))
        Dim currParent As TreeNode
        Dim folderParts() As String
        flist = folderList
        For Each folder As String In folderList
            currParent = newParent
            folderParts = folder.Split("\")
            folderParts(0) = ""
            Dim found As Boolean
            Dim viewFolder As Object
            For Each folderName As String In folderParts
                found = False
                If Not folderName = "" Then
                    For Each viewFolder In currParent.Nodes
                        If viewFolder.text = folderName Then
                            currParent = viewFolder
                            found = True
                        End If
                    Next
                    If Not found Then
                        currParent = currParent.Nodes.Add(folderName)
                    End If
                End If
            Next
        Next
        newParent.ExpandAll()
    End Sub
    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub
    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            ' FullPath joins the node texts with the tree's path separator and includes the root's
            ' text, so picking the root returns just its name.
            sResult = FoldersTVW.SelectedNode.FullPath
            Me.Close()
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If
    End Sub
    Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sResult = "\CHANGE\"
        Me.Close()
    End Sub
    Private Sub PortalPrivateFolders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Keeps any result set by a button and fills in "\DONTCALL\" otherwise.
        If sResult = "" Then sResult = "\DONTCALL\"
    End Sub
End Class
