' A ListView that lists one folder's files with type, last write time, description, status and a
' hidden full-path column, and handles drag-and-drop and keyboard shortcuts for them. ShowFiles
' fills the rows; every drop, drag and menu action ends by calling it again for the folder of the
' tree node selected on DDM. A right-button drop stores the files in draggedFiles and raises
' DragDropMenu. The Move or Copy item then consumes that list, and Cancel or any other way of
' closing the menu clears it. Keys are forwarded to DDM's menu items through PerformClick.
Imports System.IO

Public Class DDMListView
    Private currentFolder As String
    ''' <summary>
    ''' Minimum column widths in pixels, applied after the columns are auto-sized in ShowFiles.
    ''' </summary>
    Private docNameMin As Int64 = 120
    Private typeMin As Int64 = 50
    Private lastMin As Int64 = 130
    Private descMin As Int64 = 0
    Private statusMin As Int64 = 60
    Private draggedFiles As System.Collections.Specialized.StringCollection
    Private moveDragFlag As Boolean
    Private rightMouse As Boolean

    Public Property moveFlag() As Boolean
        Get
            Return moveDragFlag
        End Get
        Set(ByVal value As Boolean)
            moveDragFlag = value
        End Set
    End Property

    Public Property rightButton() As Boolean
        Get
            Return rightMouse
        End Get
        Set(ByVal value As Boolean)
            rightMouse = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the rows from scratch. BeginUpdate and EndUpdate bracket the work so the control
    ''' redraws once, and EndUpdate is reached on every exit path.
    ''' </summary>
    Public Sub ShowFiles(ByVal passedFolder As String)
        currentFolder = passedFolder
        Dim f As Integer
        Me.Items.Clear()
        Me.BeginUpdate()
        ' The CLIENTS folder directly under DDM.dataPath is compared case-insensitively and is
        ' left with no rows. For example, dataPath "C:\Data\" matches "c:\data\clients".
        If passedFolder.ToUpper <> DDM.dataPath.ToUpper.TrimEnd("\"c) & "\CLIENTS" Then
            Dim dirInfo As New DirectoryInfo(passedFolder)
            Dim fileInfo As FileInfo
            Dim fileInfoArrayBP() As FileInfo
            Try
                fileInfoArrayBP = dirInfo.GetFiles()
            Catch ex As Exception
                Me.EndUpdate()
                Exit Sub
            End Try

            For Each fileInfo In fileInfoArrayBP
                ' The .dat and .ddmpsp companion files are never listed as rows of their own.
                If Path.GetExtension(fileInfo.Name).ToUpper = ".DAT" Or Path.GetExtension(fileInfo.Name).ToUpper = ".DDMPSP" Then Continue For
                Dim extension As String
                Dim desc As String = ""
                Dim descrip As String = ""
                Dim statusIndex As String = ""
                Dim status As String = ""
                ' For a link file, the type column shows "Linked - " followed by the first three
                ' characters of its first line. An empty link file gives just "Linked - ".
                If fileInfo.Name.ToUpper.EndsWith("DLF") Then
                    f = FreeFile()
                    FileOpen(f, fileInfo.FullName, OpenMode.Input)
                    Dim linkName As String = If(EOF(f), "", LineInput(f))
                    extension = "Linked - " & Strings.Left(linkName, 3)
                    FileClose(f)
                Else
                    ' FileInfo.Extension keeps the leading dot, so a PDF shows as ".pdf File".
                    extension = fileInfo.Extension.ToString

                End If


                If Path.HasExtension(fileInfo.FullName) Then
                    ' The description and status come from a companion file with the same path but
                    ' a .dat extension.
                    If My.Computer.FileSystem.FileExists(fileInfo.FullName.Replace(Path.GetExtension(fileInfo.FullName), ".dat")) Then
                        Try
                            f = FreeFile()
                            FileOpen(f, fileInfo.FullName.Replace(Path.GetExtension(fileInfo.FullName), ".dat"), OpenMode.Input)
                            ' Each read takes three fields. The loop stops at the first record
                            ' whose first field is "Description", so the values kept are from that
                            ' record, or from the last record if none matches.
                            Do While EOF(f) = False
                                Input(f, desc)
                                Input(f, descrip)
                                Input(f, statusIndex)
                                If desc = "Description" Then Exit Do
                            Loop
                        Catch ex As Exception
                            ' On a read error only the description is blanked. Any status index
                            ' already read is kept.
                            descrip = ""
                        Finally
                            FileClose(f)
                        End Try

                    End If
                End If
                Dim fileItem As New ListViewItem(Path.GetFileNameWithoutExtension(fileInfo.Name))
                fileItem.SubItems.Add(extension & " File")
                fileItem.SubItems.Add(fileInfo.LastWriteTime.ToString)
                fileItem.SubItems.Add(descrip)
                ' Val turns an empty or non-numeric index into 0, so such a file shows the first
                ' status item's text. An index of 2 with four status items shows the third item.
                ' An index at or past the item count leaves the status blank.
                If DDM.StatusToolStripMenuItem.DropDownItems.Count > CInt(Val(statusIndex)) And Val(statusIndex) >= 0 Then
                    status = DDM.StatusToolStripMenuItem.DropDownItems(CInt(Val(statusIndex))).Text
                End If
                fileItem.SubItems.Add(status)
                ' The full path is stored in column 5, which is hidden below. ItemDrag reads the
                ' paths from it.
                fileItem.SubItems.Add(fileInfo.FullName)

                Me.Items.Add(fileItem)
            Next fileInfo
            dirInfo = Nothing
            fileInfo = Nothing
            fileInfoArrayBP = Nothing
            ' Columns are auto-sized to their content and then widened to the minimums. The
            ' description column is sized separately by SizeChanged.
            Me.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            If Me.Columns(0).Width < docNameMin Then Me.Columns(0).Width = docNameMin
            If Me.Columns(1).Width < typeMin Then Me.Columns(1).Width = typeMin
            If Me.Columns(2).Width < lastMin Then Me.Columns(2).Width = lastMin
            If Me.Columns(4).Width < statusMin Then Me.Columns(4).Width = statusMin
            Me.Columns(5).Width = 0
            Dim mye1 As New EventArgs
            ' Calls the resize handler directly so the description column fills the remaining
            ' width right away.
            DDMListView_SizeChanged(Me, mye1)
            Me.Sort()
        End If
        Me.EndUpdate()
    End Sub

    Private Sub DDMListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Drops are accepted only while DDM.TSB_Drag_On is visible. Otherwise Effect stays at its
        ' default and the drop is refused.
        If DDM.TSB_Drag_On.Visible Then
            ' KeyState bit 2 is the right mouse button. It is recorded here so DragDrop can choose
            ' between showing the menu and copying or moving at once.
            If (e.KeyState And 2) = 2 Then
                e.Effect = DragDropEffects.All
                rightButton = True
            Else
                rightButton = False
                e.Effect = DragDropEffects.All
            End If
        End If
    End Sub
    Private Sub DDMListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        'Assign the files to an array.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim FileDrop As New DataObject(DataFormats.FileDrop, e.Data.GetData(DataFormats.FileDrop))

            If rightButton Then
                ' Mono's GetFileDropList casts the FileDrop String() to a StringCollection and throws: it is read as set.
                Dim fileList As New System.Collections.Specialized.StringCollection
                ' The list is kept in draggedFiles for the drop menu's item handlers, which run
                ' after this handler has returned.
                fileList.AddRange(FileDrop.GetData(DataFormats.FileDrop))
                DragDropMenu.Show(e.X, e.Y)
                draggedFiles = fileList
                Exit Sub
            End If
            'Loop through the array and add the files to the list.
            For Each filename As String In FileDrop.GetData(DataFormats.FileDrop)
                Try

                    ' Files are moved only when the reported effect is Move and copied otherwise.
                    ' The target is the folder of the selected tree node, under the same file
                    ' name.
                    If e.Effect = DragDropEffects.Move Then
                        My.Computer.FileSystem.MoveFile(filename, System.IO.Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), System.IO.Path.GetFileName(filename)))

                    Else
                        My.Computer.FileSystem.CopyFile(filename, System.IO.Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), System.IO.Path.GetFileName(filename)))

                    End If

                Catch ex As Exception
                    ' A failure is reported for that file only, and the loop goes on with the
                    ' rest.
                    MsgBox("An error occured trying to copy " & filename & " to " & DDM.DdmTree1.SelectedNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
                End Try

            Next

            ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))
            rightButton = False
        End If
    End Sub
   
    Private Sub DDMListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        ' The array is sized to the selection and filled with the full paths from the hidden
        ' column 5.
        Dim draggedFiles(Me.SelectedItems.Count - 1) As String
        Dim newCount As Int64 = 0
        For Each selectedFiles As ListViewItem In Me.SelectedItems
            draggedFiles(newCount) = selectedFiles.SubItems(5).Text
            newCount = newCount + 1
        Next
        Dim dropData As New DataObject(DataFormats.FileDrop, draggedFiles)
        ' DoDragDrop blocks until the drag ends, so moveFlag reads True only while a drag started
        ' here is in progress.
        moveFlag = True
        DoDragDrop(dropData, DragDropEffects.All)
        moveFlag = False
        ' Refreshes afterwards because a drop elsewhere may have moved files out of this folder.
        ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))
    End Sub
    Private Sub DDMListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Enter
                DDM.OpenDocumentToolStripMenuItem.PerformClick()
            Case System.Windows.Forms.Keys.Delete
                DDM.DeleteToolStripMenuItem2.PerformClick()
            ' With Control held, CInt(True) is -1, so the case value equals the key code. Without
            ' Control it is 0, and the plain key matches none of these cases.
            Case System.Windows.Forms.Keys.C And CInt(e.Control)
                DDM.CopyToClipboardToolStripMenuItem.PerformClick()
            Case System.Windows.Forms.Keys.V And CInt(e.Control)
                DDM.PasteToolStripMenuItem.PerformClick()
            Case System.Windows.Forms.Keys.X And CInt(e.Control)
                DDM.CutToolStripMenuItem.PerformClick()
            ' 65 is the value of Keys.A, so Ctrl+A selects every row.
            Case 65 And CInt(e.Control)
                For Each selectedFiles As ListViewItem In Me.Items
                    selectedFiles.Selected = True
                Next
        End Select
    End Sub
    ''' <summary>
    ''' The description column takes whatever width the other columns leave, minus 5. For example, a
    ''' width of 800 with 500 in the other columns gives 295. The column is found by its header text
    ''' when summing and by index 3 when set.
    ''' </summary>
    Private Sub DDMListView_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Dim colWidth As Int64
        For Each col As ColumnHeader In Me.Columns
            If col.Text <> "Description" Then
                colWidth = colWidth + col.Width
            End If
        Next
        Me.Columns(3).Width = Me.Width - colWidth - 5
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CancelDragItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelDragItem.Click
        draggedFiles = Nothing
        rightButton = False
    End Sub
    Private Sub DragDropMenu_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles DragDropMenu.Closed
        ' A close caused by clicking an item keeps draggedFiles so the Move or Copy handler can
        ' still read it. Any other close discards the pending drop.
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            draggedFiles = Nothing
            rightButton = False
        End If

    End Sub

    Private Sub MoveDragItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDragItem.Click
        ' draggedFiles holds the list stored by DragDrop. Each file is moved into the selected
        ' node's folder, and a failure only skips that file.
        For Each filename As String In draggedFiles
            Try
                My.Computer.FileSystem.MoveFile(filename, System.IO.Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), System.IO.Path.GetFileName(filename)))

            Catch ex As Exception
                MsgBox("An error occured trying to copy " & filename & " to " & DDM.DdmTree1.SelectedNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
            End Try

        Next
        draggedFiles = Nothing
        rightButton = False
        ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))
    End Sub

    Private Sub CopyDragItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyDragItem.Click
        ' Copies the pending files the same way the Move item moves them, and then clears the
        ' state and refreshes.
        For Each filename As String In draggedFiles
            Try
                My.Computer.FileSystem.CopyFile(filename, System.IO.Path.Combine(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode), System.IO.Path.GetFileName(filename)))

            Catch ex As Exception
                MsgBox("An error occured trying to copy " & filename & " to " & DDM.DdmTree1.SelectedNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
            End Try
        Next
        draggedFiles = Nothing
        rightButton = False
        ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))

    End Sub

    ''' <summary>
    ''' Runs repeatedly on the drag source while DoDragDrop in ItemDrag is in progress. Each call
    ''' decides whether the drag continues, drops or cancels.
    ''' </summary>
    Private Sub DDMListView_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles Me.QueryContinueDrag
        ' A drop the target took no effect for (dragging off) comes as Cancel, and stays one.
        If e.Action <> DragAction.Cancel Then e.Action = DragAction.Drop
        ' Any set key or button bit keeps the drag going, so it drops only once everything is
        ' released. Mono's KeyState holds no mouse buttons, so a button still down is asked for.
        If (e.KeyState And -1) <> 0 Or Control.MouseButtons <> Windows.Forms.MouseButtons.None Then
            e.Action = DragAction.Continue
        ElseIf (e.KeyState And 2) <> 0 Then
            e.Action = DragAction.Continue
        End If
    End Sub
End Class
