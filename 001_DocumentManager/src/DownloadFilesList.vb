Public Class DownloadFilesList
    Public sResult As String 'dontcall, change or continue from code
    Public flist() As String 'the folderlist of the selected client
    Dim dlList() As String 'the list of files selected
    Public Sub New(ByVal folderList() As String)

        ' This call is required by the designer.
        InitializeComponent()

        Dim clientName As String
        Dim ir As Long
        ' Client name is the text before the first backslash of the first entry; an empty list or
        ' a first entry without a backslash throws here.
        ir = folderList(0).ToUpper.IndexOf("\")
        clientName = folderList(0).Substring(0, ir)
        Me.Text = "Folder List For " & clientName
        ' Add any initialization after the InitializeComponent() call.
        flist = folderList
        Dim displayPath As String 'the actual string
        Dim segmentsToDrop, i3 As Long 'number of folder layers to strip from the start of the path, loop counter
        For Each tmpStr As String In folderList
            displayPath = tmpStr
            segmentsToDrop = 1
            If displayPath.ToUpper.StartsWith("USERS") = True Then
                segmentsToDrop = 3
            End If
            ' Drops the leading path segments: "Smith\Tax\a.pdf" shows as "Tax\a.pdf"; paths
            ' starting with USERS drop three segments.
            For i3 = 1 To segmentsToDrop
                displayPath = Mid(displayPath, displayPath.ToUpper.IndexOf("\") + Len("\") + 1)
            Next
            FolderLVW.Items.Add(displayPath)
        Next

        FolderLVW.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub DownloadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadBTN.Click
        If FolderLVW.SelectedIndices.Count = 0 Then
            MsgBox("Please select a file to download.", vbOKOnly + vbInformation, "Download From Portal")
            Exit Sub
        End If
        ReDim dlList(FolderLVW.SelectedItems.Count - 1)
        Dim i1 As Integer 'counts how many selected items have been done
        Dim i2 As Integer 'zero based index of selected item
        i1 = 0
        ' List rows were added in flist order, so a row index maps straight to its full path.
        For Each i2 In FolderLVW.SelectedIndices
            dlList(i1) = flist(i2)
            i1 = i1 + 1
        Next
        sResult = "\CONTINUE\"
        Me.Close()
    End Sub

    Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeBTN.Click
        sResult = "\CHANGE\"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Holds files only after Download; otherwise Nothing.
    ''' </summary>
    Public ReadOnly Property getFiles() As String()
        Get
            Return dlList
        End Get
    End Property
End Class
