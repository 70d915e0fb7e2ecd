''' <summary>
''' Builds a browsable tree from a list of backslash-separated folder paths and returns the chosen
''' folder's full path through sResult, or "\DONTCALL\" on cancel.
''' </summary>
Public Class PortalDownloadFolders

    Public sResult As String
    Public flist() As String

    Public Sub New(ByVal folderList As String())

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim sRoot As String = folderList(0)
        ' The first segment of the first path names the single root, so folderList must hold at
        ' least one entry.
        Dim tv As TreeNode = FoldersTVW.Nodes.Add(sRoot.Split("\"c)(0))
        flist = folderList
        For Each s As String In folderList
            Dim tvP As TreeNode = tv
            Dim asPath() As String = s.Split("\"c)
            ' Each path's own first segment is dropped and assumed to match the root, so
            ' "Root\A\B" and "Root\A\C" both give Root > A, with B and C sharing that one A node.
            asPath(0) = ""
            For Each p As String In asPath
                Dim bFound As Boolean = False
                ' Empty segments from doubled or trailing backslashes are skipped.
                If p = "" Then Continue For
                For Each t In tvP.Nodes
                    If t.text = p Then
                        tvP = t
                        bFound = True
                    End If
                Next
                If bFound = True Then Continue For
                tvP = tvP.Nodes.Add(p)
            Next
        Next
        tv.ExpandAll()

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If IsNothing(FoldersTVW.SelectedNode) = False Then
            ' FullPath joins node texts with the tree's path separator, so the result begins with
            ' the root name, for example Root\A\B.
            sResult = FoldersTVW.SelectedNode.FullPath
            Me.Close()
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If
    End Sub

End Class
