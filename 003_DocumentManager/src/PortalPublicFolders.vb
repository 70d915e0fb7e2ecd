''' <summary>
''' Lets the user pick one upload folder from a tree built out of backslash-separated paths, and
''' reports the outcome through the public sResult field once the form closes. The constructor
''' builds the tree under a single root node. Each button sets sResult and closes the form.
''' FormClosing fills in the cancel value only when no button has already set one.
''' </summary>
Public Class PortalPublicFolders
    Public sResult As String
    Public flist() As String

    Public Sub New(ByVal folderList() As String)
        InitializeComponent()

        Dim currentNode As Windows.Forms.TreeNode

        ' The root is the first segment of the first path only. Each path's own first segment is
        ' blanked below and skipped, so every path is placed under this one root. For example,
        ' "Pub\A\B" and "Pub\A\C" give Pub > A > B, C. An empty folderList throws here.
        currentNode = FoldersTVW.Nodes.Add(folderList(0).Split("\")(0))
        flist = folderList

        For Each folder As String In folderList
            Dim tempNode As Windows.Forms.TreeNode = currentNode
            Dim path() As String = folder.Split("\")
            ' Blank segments are skipped, which also drops the empty pieces left by doubled or
            ' trailing backslashes.
            path(0) = ""
            For Each subF As String In path
                Dim nodeExists As Boolean = False
                If subF = "" Then Continue For
                ' The scan goes on after a match, so when sibling names repeat, the last match
                ' wins.
                For Each sibling As Object In tempNode.Nodes
                    If sibling.text = subF Then
                        tempNode = sibling
                        nodeExists = True
                    End If
                Next
                If nodeExists = True Then Continue For
                tempNode = tempNode.Nodes.Add(subF)
            Next
        Next
        currentNode.ExpandAll()
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            ' FullPath joins node texts with the tree's PathSeparator, starting at the root text.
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

    Private Sub PortalPublicFolders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close, including the Me.Close calls from the buttons. A Nothing
        ' string compares equal to "" in VB, so an untouched sResult also gets the cancel value.
        If sResult = "" Then
            sResult = "\DONTCALL\"
        End If
    End Sub
End Class
