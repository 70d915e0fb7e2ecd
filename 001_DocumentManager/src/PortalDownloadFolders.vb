''' <summary>
''' Shows backslash-separated folder paths as one tree and returns the path the user picks in
''' sResult. Upload returns the selected node's full path. Cancel, or closing without a pick, leaves
''' the marker "\DONTCALL\".
''' </summary>
Public Class PortalDownloadFolders
    Public sResult As String
    Public flist() As String

    Public Sub New(ByVal folderList() As String)
        InitializeComponent()
        ' folderList needs at least one entry. The first segment of the first path names the
        ' single root for every path.
        Dim PName As String = folderList(0)
        Dim rootNode As TreeNode = FoldersTVW.Nodes.Add(PName.Split("\")(0))
        flist = folderList
        For Each item As String In folderList
            Dim curNode As TreeNode = rootNode, s() As String = item.Split("\")
            ' The leading segment is blanked because all paths hang under the one root, so "P\A\B"
            ' adds A and then B beneath it.
            s(0) = ""
            For Each node As String In s
                Dim found As Boolean = False
                If node = "" Then
                Else
                    ' The search does not stop at a match, so among duplicate siblings the last
                    ' match wins.
                    For Each child As Object In curNode.Nodes
                        If child.text = node Then
                            curNode = child
                            found = True
                        End If
                    Next
                    If found = True Then
                    Else
                        curNode = curNode.Nodes.Add(node)
                    End If
                End If
            Next
        Next
        rootNode.ExpandAll()
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            ' FullPath includes the root text and joins the segments with the tree's path
            ' separator.
            sResult = FoldersTVW.SelectedNode.FullPath
            Me.Close()
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If

    End Sub

    Private Sub PortalDownloadFolders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If sResult = "" Then
            sResult = "\DONTCALL\"
        End If
    End Sub
End Class
