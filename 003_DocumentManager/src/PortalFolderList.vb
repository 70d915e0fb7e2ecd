''' <summary>
''' Shows a dialog that turns backslash-separated folder paths into a tree under one root and
''' reports the user's choice through sResult. The constructor builds the tree and merges shared
''' path segments into single nodes. Each button sets sResult to one of three values and closes the
''' form: the chosen node's full path, "\CHANGE\" or "\DONTCALL\". The caller reads sResult after
''' the form closes.
''' </summary>
Public Class PortalFolderList
    ''' <summary>
    ''' Stays empty until a button or the closing handler sets it.
    ''' </summary>
    Public sResult As String
    Public flist() As String
    Public Sub New(ByVal folderList() As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim sParent As String
        Dim newParent As TreeNode
        Dim currParent As TreeNode
        Dim folderParts() As String
        If Not IsNothing(folderList) Then
            ' The root's text is the first path's segment before its first backslash, so
            ' "ClientA\Reports\Q1" gives the root "ClientA".
            sParent = folderList(0)
            newParent = FoldersTVW.Nodes.Add(sParent.Split("\")(0))
            Me.Text = "Folder List For " & sParent
            flist = folderList
            For Each folder As String In folderList
                currParent = newParent
                folderParts = folder.Split("\")
                ' The first segment is blanked, and the empty-name test below skips it, so every
                ' path hangs under that one root whatever its own first segment is.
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
        End If
    End Sub
    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub
    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            ' Only the root node is refused here.
            If Not FoldersTVW.SelectedNode.Equals(FoldersTVW.Nodes.Item(0)) Then
                ' InStr returns a nonzero position on a match, which counts as True, and
                ' upper-casing makes the match case-insensitive. The upload still goes ahead after
                ' the notice.
                If InStr(FoldersTVW.SelectedNode.FullPath.ToUpper, "OFFICE USE ONLY") Then
                    MsgBox("Files uploaded to 'Office Use Only' will not be visible to end clients.", MsgBoxStyle.Information, "Internal Folder")
                End If
                sResult = FoldersTVW.SelectedNode.FullPath
                Me.Close()
            Else
                MsgBox("Cannot upload to client's root folder.", MsgBoxStyle.Critical, "Invalid Folder")
            End If
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If
    End Sub
    Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeBTN.Click
        sResult = "\CHANGE\"
        Me.Close()
    End Sub
    Private Sub PortalFolderList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including the window's close box, so an unset result becomes
        ' "\DONTCALL\" and results set by the buttons are kept.
        If sResult = "" Then sResult = "\DONTCALL\"
    End Sub
End Class
