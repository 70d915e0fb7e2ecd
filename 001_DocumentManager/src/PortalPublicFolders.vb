''' <summary>
''' Shows backslash-separated folder paths as a tree and reports the user's pick through sResult,
''' which the caller reads after the form closes. The constructor uses the first segment of the
''' first path as the single root and merges every path's remaining segments under it, reusing
''' existing child nodes. For example, "Root\A\B" and "Root\A\C" give Root &gt; A &gt; B, C. Upload
''' stores the selected node's FullPath. Cancel stores "\DONTCALL\", and so does closing the form
''' without a choice.
''' </summary>
Public Class PortalPublicFolders
    Public sResult As String
    Public flist() As String

    Public Sub New(ByVal folderList() As String)
        InitializeComponent()

        Dim tn As System.Windows.Forms.TreeNode
        tn = FoldersTVW.Nodes.Add(folderList(0).Split("\")(0))

        flist = folderList

        For Each sfolder As String In folderList
            Dim tnCurrent As System.Windows.Forms.TreeNode = tn
            Dim snodes() As String = sfolder.Split("\")
            snodes(0) = ""

            For Each s As String In snodes
                Dim bFound As Boolean = False

                If s = "" Then Continue For

                For Each node In tnCurrent.Nodes
                    If node.text = s Then
                        tnCurrent = node
                        bFound = True
                    End If
                Next

                If bFound = True Then Continue For
                tnCurrent = tnCurrent.Nodes.Add(s)
            Next
        Next
        tn.ExpandAll()
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            sResult = FoldersTVW.SelectedNode.FullPath
            Me.Close()
            Return
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If

    End Sub

    Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sResult = "\CHANGE\"
        Me.Close()
    End Sub

    Private Sub PortalPublicFolders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If sResult = "" Then sResult = "\DONTCALL\"
    End Sub


End Class
