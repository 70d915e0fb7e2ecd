' Shows a folder-tree picker that merges backslash-separated paths under a root named from the
' first entry's first segment. The Upload and Cancel buttons, or simply closing the form, leave
' the choice in sResult for the caller to read afterwards.
Imports System.Windows.Forms

Public Class PortalPrivateFolders

    Public sResult As String
    Public flist() As String

    Public Sub New(ByVal folderList() As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim acctname As String = folderList(0)
        Dim rootnode As TreeNode = FoldersTVW.Nodes.Add(acctname.Split("\")(0))

        flist = folderList
        For Each entry As String In folderList
            Dim currentnode As TreeNode = rootnode
            Dim folders() As String = entry.Split("\")
            ' The leading segment is the account name already held by the root, so it is blanked
            ' and then skipped like any empty segment from doubled or trailing backslashes.
            folders(0) = ""
            For Each folder As String In folders
                Dim found As Boolean = False
                If folder = "" Then
                    'ignore
                Else
                    For Each node In currentnode.Nodes
                        If node.text = folder Then
                            currentnode = node
                            found = True
                        Else
                            'keep checking others
                        End If
                    Next
                    If found Then
                        'don't add a node
                    Else
                        currentnode = currentnode.Nodes.Add(folder)
                    End If
                End If
            Next
        Next

        rootnode.ExpandAll()

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        ' Unlike the portal folder list, this dialog allows the root node to be chosen. FullPath
        ' joins the node texts from the root down with the tree's path separator.
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            sResult = FoldersTVW.SelectedNode.FullPath
            Me.Close()
        Else
            MsgBox("Please select a single folder.", 16, "Select Folder")
        End If
    End Sub

    Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sResult = "\CHANGE\"
        Me.Close()
    End Sub

    Private Sub PortalPrivateFolders_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A string field left as Nothing compares equal to "" in Visual Basic, so closing the
        ' window by its frame also yields "\DONTCALL\".
        If sResult = "" Then
            sResult = "\DONTCALL\"
        End If
    End Sub
End Class
