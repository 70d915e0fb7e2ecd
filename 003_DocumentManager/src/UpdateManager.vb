Imports System.IO

Public Class UpdateManager

#Region "Envents"
    Private Sub UpdateNotes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateNotes.DoubleClick
        ' SubItems(2) is the hidden zero-width column holding the note's full path, added third in
        ' BuildUpdateListview.
        Process.Start(UpdateNotes.SelectedItems.Item(0).SubItems(2).Text)
    End Sub

    Private Sub UpdateNotes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UpdateNotes.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim ea As New EventArgs
            ' Enter with nothing selected runs the patch updater; with a row selected it opens
            ' that note instead.
            If IsNothing(UpdateNotes.SelectedItems) Or UpdateNotes.SelectedItems.Count = 0 Then
                UpdateButton.PerformClick()
            Else
                UpdateNotes_DoubleClick(sender, ea)
            End If
        End If
    End Sub

    Private Sub UpdateManager_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Enter Then
            If IsNothing(UpdateNotes.SelectedItems) Or UpdateNotes.SelectedItems.Count = 0 Then
                UpdateButton.PerformClick()
            End If
        End If
    End Sub

    Private Sub ExitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub HelpBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpBtn.Click
        Help.ShowHelp(Me, Path.Combine(DDM.exeDir, "DMS.CHM"), HelpNavigator.KeywordIndex, "Update")
    End Sub

    Private Sub UpdateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateButton.Click
        Dim updateProcess As Process = Process.Start(Path.Combine(DDM.exeDir, "PTCHMGR2.EXE"), "MIRONIX.EXE UPDATE")
        If Not IsNothing(updateProcess) Then
            ' The main window closes only when a new updater process was started, since
            ' Process.Start returns Nothing otherwise. The Update Manager is modal: it ends with OK
            ' and the close is posted (under Mono a Close made while it is open destroys the main
            ' window and leaves the program in its message loop).
            Me.DialogResult = DialogResult.OK
            DDM.BeginInvoke(New MethodInvoker(AddressOf DDM.Close))
        End If
    End Sub

    Private Sub Automatic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Automatic.Click
        Process.Start(Path.Combine(DDM.exeDir, "DDMAUUP.EXE"), "SHOW")
    End Sub

#End Region

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        BuildUpdateListview()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub BuildUpdateListview()
        Dim notesDir As String = DDM.exeDir
        Dim files As ObjectModel.ReadOnlyCollection(Of String)
        Dim sLine As String
        Dim fileName As String
        notesDir = Path.Combine(notesDir, "SERVPACK", "NOTES")
        Dim lstSort As ListViewItem
        Dim reader As StreamReader
        Try
            files = My.Computer.FileSystem.GetFiles(notesDir, FileIO.SearchOption.SearchTopLevelOnly, "*.txt")
            For Each fileName In files
                lstSort = New ListViewItem()
                reader = My.Computer.FileSystem.OpenTextFileReader(fileName)
                sLine = reader.ReadLine()
                ' The note's first line names it; only its file name without extension is shown.
                lstSort.Text = Path.GetFileNameWithoutExtension(sLine)
                sLine = reader.ReadLine()
                ' The second line must begin with "Release Date: "; those 14 characters are cut
                ' and the rest shown in the Date column.
                lstSort.SubItems.Add(sLine.Remove(0, "Release Date: ".Length))
                lstSort.SubItems.Add(fileName)
                UpdateNotes.Items.Add(lstSort)
            Next
        Catch ex As DirectoryNotFoundException
            ' No service pack has filed a note yet: the list stays empty.
        End Try
        SortNotes()
    End Sub

    Private Sub SortNotes()

        ' Column 1 is the Date subitem, sorted descending so the newest note comes first.
        UpdateNotes.ListViewItemSorter = New GWLVWSort(1, SortOrder.Descending)
        Me.UpdateNotes.Sort()
    End Sub
End Class
