''' <summary>
''' Builds a tree from backslash-separated folder paths under one root node and reports the user's
''' choice in sResult. The constructor builds the tree. Each button handler sets sResult to the
''' selected node's full path, "\CHANGE\" or "\DONTCALL\", and then closes the form. FormClosing
''' fills in "\DONTCALL\" when nothing was set, so callers should read sResult only after the form
''' has closed.
''' </summary>
Public Class PortalFolderList

    Public sResult As String
    Public flist() As String

    Public Sub New(ByVal folderList() As String)

        ' This call is required by the designer.
        InitializeComponent()

        If Not IsNothing(folderList) Then

            ' The root node is named from the first segment of the first entry only. Each entry's
            ' own first segment is then blanked, so all entries are treated as sharing that root.
            Dim acctname As String = folderList(0)
            Dim rootnode As TreeNode = FoldersTVW.Nodes.Add(acctname.Split("\")(0))
            Me.Text = "Folder List For " & acctname

            flist = folderList
            For Each entry As String In folderList
                Dim currentnode As TreeNode = rootnode
                Dim folders() As String = entry.Split("\")
                ' For "Acct\Tax\Returns" the segments become "", "Tax" and "Returns". The empty
                ' one is skipped, "Tax" is found or added under the root, and "Returns" is found
                ' or added under "Tax", so shared prefixes merge into one branch.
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

        End If

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            If Not FoldersTVW.SelectedNode.Equals(FoldersTVW.Nodes(0)) Then
                ' InStr returns a position, so any nonzero match counts as found, whatever the
                ' case. The warning is only informational and the upload still goes ahead.
                If InStr(FoldersTVW.SelectedNode.FullPath.ToUpper, "OFFICE USE ONLY") Then
                    MsgBox("Files uploaded to 'Office Use Only' will not be visible to end clients.", 64, "Internal Folder")
                End If
                sResult = FoldersTVW.SelectedNode.FullPath
                Me.Close()
            Else
                MsgBox("Cannot upload to client's root folder.", 16, "Invalid Folder")
            End If
        Else
            MsgBox("Please select a single folder.", 16, "Select Folder")
        End If
    End Sub

    Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeBTN.Click
        sResult = "\CHANGE\"
        Me.Close()
    End Sub

    Private Sub PortalFolderList_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If sResult = "" Then
            sResult = "\DONTCALL\"
        End If
    End Sub
End Class
