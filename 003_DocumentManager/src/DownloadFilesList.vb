''' <summary>
''' Shows one client's folder paths with their leading segments trimmed, lets the user pick some,
''' and reports the outcome through sResult and getFiles. The list view is filled in the same order
''' as flist, so a selected index maps back to the full path. Each button sets a marker string in
''' sResult and closes the form. getFiles holds paths only after Download.
''' </summary>
Public Class DownloadFilesList
    Public sResult As String
    Public flist() As String
    Private dlList() As String

    Public Sub New(ByVal folderList As String())
        ' This call is required by the designer.
        InitializeComponent()
        Dim SourceClient As String
        ' The client name is the text before the first backslash of the first entry.
        Dim RC As Long = folderList(0).ToUpper.IndexOf("\")
        SourceClient = folderList(0).Substring(0, CInt(RC))
        Me.Text = "Folder List For " & SourceClient
        flist = folderList
        Dim s As String
        Dim slen As Long
        Dim ctr As Long
        For Each s In folderList
            slen = 1
            ' Entries starting with USERS lose three leading segments and others lose one, so
            ' "USERS\a\b\docs" displays as "docs".
            If s.ToUpper.StartsWith("USERS") Then slen = 3
            For ctr = 1 To slen
                s = Mid(s, s.ToUpper.IndexOf("\") + Len("\") + 1)
            Next

            FolderLVW.Items.Add(s)
        Next

        FolderLVW.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub DownloadBTN_Click(sender As Object, e As EventArgs) Handles DownloadBTN.Click
        ReDim dlList(FolderLVW.SelectedItems.Count - 1)
        Dim ctr As Integer = 0

        Dim a As Integer
        For Each a In FolderLVW.SelectedIndices()
            dlList(ctr) = flist(a)
            ctr += 1
        Next
        sResult = "\CONTINUE\"
        Me.Close()
    End Sub

    Private Sub ChangeBTN_Click(sender As Object, e As EventArgs) Handles ChangeBTN.Click
        sResult = "\CHANGE\"
        Me.Close()
    End Sub
    Public ReadOnly Property getFiles As String()
        Get
            Return dlList
        End Get
    End Property
End Class
