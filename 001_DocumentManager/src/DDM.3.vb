' Implements the folder delete, new-document, open, copy, cut, paste, import, rename and
' column-sort commands of the DDM form, acting on the folder selected in DdmTree1 and the files
' listed in DdmListView1. Each handler builds paths from DdmTree1.getPathFromNode of the selected
' node and, after changing files, reloads the list through DdmListView1.ShowFiles. Column 5 of
' each list item holds the full path used as the source of every file operation. Most file
' operations also act on a same-named .dat file beside the document and append an entry to it
' through AddDatInfo. Copy and cut pass files to paste through the system clipboard, with a
' "Preferred DropEffect" stream carrying the choice between copy and move.
Imports System.IO

Partial Public Class DDM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order last applied by the column-click sort; read on the next click to decide whether to
    ''' flip direction.
    ''' </summary>
    Private m_SortingColumnOrder As SortOrder
    ''' <summary>
    ''' Column last sorted on; stays Nothing until the first header click, which makes that first
    ''' sort ascending.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader

#Region "File Menu Items"

    ''' <summary>
    ''' Deletes the selected folder only when it has no subfolders and no files; otherwise it
    ''' explains that the subitems must go first.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem1.Click

        Dim answer As String
        answer = ""
        ' Check to see if directory is empty
        If My.Computer.FileSystem.GetDirectories(DdmTree1.getPathFromNode(DdmTree1.SelectedNode)).Count = 0 And My.Computer.FileSystem.GetFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode)).Count = 0 Then

            Try
                ' ThrowIfDirectoryNonEmpty keeps the delete from removing contents if files appear
                ' between the emptiness check and this call.
                My.Computer.FileSystem.DeleteDirectory(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
                ' The tree node is removed only after the delete on disk succeeded, so a failure
                ' leaves the tree matching the disk.
                DdmTree1.SelectedNode.Remove()
            Catch ex As Exception
                MsgBox("Unable to delete folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Delete Error")
            End Try
        Else
            MsgBox("To delete " & DdmTree1.SelectedNode.Text & ", you must first delete its subitems.", MsgBoxStyle.Critical, "Delete Is Not Allowed")

        End If

    End Sub


    ''' <summary>
    ''' Creates an empty Word document in the selected folder through Word automation, leaving Word
    ''' open on it, then reloads the list.
    ''' </summary>
    Private Sub NewWordFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewWordFileToolStripMenuItem.Click

        Dim strFileName As String = InputBox("Enter the name for the new Word document.", "New Word Document")
        Dim item As ListViewItem
        ' InputBox returns an empty string on Cancel as well as on empty input, so both end here.
        If strFileName = "" Then
            Return
        End If

        ' The extension is compared case-insensitively: "notes" becomes "notes.DOC", while
        ' "notes.doc" is kept as typed.
        If Not strFileName.ToUpper.EndsWith(".DOC") Then
            strFileName = strFileName & ".DOC"
        End If


        If My.Computer.FileSystem.FileExists(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName) Then
            MsgBox(strFileName & " already exists.", MsgBoxStyle.Exclamation, Me.dialogTitle)
            ' An existing file is highlighted instead of overwritten, found in the list by its
            ' name without extension.
            item = DdmListView1.FindItemWithText(Path.GetFileNameWithoutExtension(strFileName))
            item.Selected = True
            DdmListView1.Select()
        Else
            Try
                Dim oWordApp As New Microsoft.Office.Interop.Word.Application
                Dim oWordDoc As Microsoft.Office.Interop.Word.Document

                ' Create New Word Document on disk
                oWordDoc = oWordApp.Documents.Add
                ' Word is made visible and the references are only dropped, not closed, so the
                ' user keeps working in the new document.
                oWordApp.Visible = True
                oWordDoc.SaveAs(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName)

                ' We don't need them any more
                oWordApp = Nothing
                oWordDoc = Nothing
            Catch exMS As System.IO.FileNotFoundException
                MsgBox("Unable to access Microsoft Word: " & exMS.Message & ".", MsgBoxStyle.Critical, "File Error")
            Catch ex As Exception
                MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")

            End Try
            ' Runs whether or not creation succeeded, so the list reflects whatever is on disk.
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If

    End Sub

    ''' <summary>
    ''' Creates an empty Excel workbook in the selected folder through Excel automation, following
    ''' the same steps as the Word command.
    ''' </summary>
    Private Sub NewExcelFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewExcelFileToolStripMenuItem.Click

        Dim strFileName As String = InputBox("Enter the name for the new Excel spreadsheet.", "New Excel Spreadsheet")
        Dim item As ListViewItem
        If strFileName = "" Then
            Return
        End If

        If Not strFileName.ToUpper.EndsWith(".XLSX") Then
            strFileName = strFileName & ".XLSX"
        End If


        ' Dir returns an empty string when no file matches, so a non-empty result means the name
        ' is taken.
        If Not Dir(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName) = "" Then
            MsgBox(strFileName & " already exists.", MsgBoxStyle.Exclamation, Me.dialogTitle)
            item = DdmListView1.FindItemWithText(Path.GetFileNameWithoutExtension(strFileName))
            item.Selected = True
            DdmListView1.Select()
        Else
            Try
                Dim oExcelApp As New Microsoft.Office.Interop.Excel.Application
                Dim oExcelBook As Microsoft.Office.Interop.Excel.Workbook
                oExcelBook = oExcelApp.Workbooks.Add()
                oExcelApp.Visible = True
                ' TrimEnd removes any trailing periods from the name before the workbook is saved.
                oExcelBook.SaveAs(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName.TrimEnd("."c))
                ' We don't need them any more
                oExcelApp = Nothing
                oExcelBook = Nothing
            Catch exMS As System.IO.FileNotFoundException
                MsgBox("Unable to access Microsoft Word: " & exMS.Message & ".", MsgBoxStyle.Critical, "File Error")
            Catch ex As Exception
                MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")

            End Try
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If


    End Sub

    ''' <summary>
    ''' Creates an empty text file in the selected folder, opens it with the system's default
    ''' handler, then reloads the list.
    ''' </summary>
    Private Sub NewTextFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTextFileToolStripMenuItem.Click

        Dim strFileName As String = InputBox("Enter the name for the new Text file.", "New Text File")
        Dim item As ListViewItem
        If strFileName = "" Then
            Return
        End If

        ' "log" becomes "log.TXT"; a name already ending in .txt in any case is kept.
        If Not strFileName.ToUpper.EndsWith(".TXT") Then
            strFileName = strFileName & ".TXT"
        End If


        If Not Dir(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName) = "" Then
            MsgBox(strFileName & " already exists.", MsgBoxStyle.Exclamation, Me.dialogTitle)
            item = DdmListView1.FindItemWithText(Path.GetFileNameWithoutExtension(strFileName))
            item.Selected = True
            DdmListView1.Select()
        Else
            Try
                Dim i As Long
                ' FreeFile supplies an unused file number, so this open cannot clash with another
                ' handle held through the VB file functions.
                i = FreeFile()

                ' Create New Text File on disk
                FileOpen(CInt(i), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName, OpenMode.Output)
                ' Opening for Output and closing at once leaves a zero-length file on disk.
                FileClose(CInt(i))

                ' The path is quoted so a folder or file name that contains spaces reaches the
                ' shell as a single argument. Mono starts no document itself; on Linux the
                ' desktop's opener (xdg-open) does.
                If Path.DirectorySeparatorChar = "/"c Then
                    Process.Start("xdg-open", """" & DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName & """")
                Else
                    Process.Start("""" & DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strFileName & """")
                End If
            Catch ex As Exception
                MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
            End Try
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

        End If

    End Sub


#End Region

#Region "ListView Menu Items"

    ''' <summary>
    ''' Copies every selected file to the path picked in a save dialog, together with its .dat file
    ''' if one exists, and logs the export and import in both .dat files.
    ''' </summary>
    Private Sub CopyToLocationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToLocation_LVW.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to copy.", MsgBoxStyle.Exclamation, "Copy To Location")
            Return
        End If

        Dim DefaultDir As String
        DefaultDir = ""

        ' Allow user to select target file
        Dim saveDlg As New SaveFileDialog
        saveDlg.CheckPathExists = True
        saveDlg.InitialDirectory = DdmTree1.getPathFromNode(DdmTree1.SelectedNode)
        saveDlg.Title = "Select Location To Copy Files To:"
        ' The dialog is seeded with the first selected item's text; each selected file is copied
        ' to the single path chosen.
        saveDlg.FileName = DdmListView1.SelectedItems(0).Text

        If saveDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Removes the separator and file name from the chosen path to get its folder, e.g.
            ' "C:\out\memo.doc" gives "C:\out".
            Dim strDestination As String = saveDlg.FileName.Replace(Path.DirectorySeparatorChar & Path.GetFileName(saveDlg.FileName), "")

            For Each item As ListViewItem In DdmListView1.SelectedItems
                Dim strSourceFile As String = item.SubItems(5).Text
                ' If source file is a DLF file, get the actual file name
                If strSourceFile.Substring((Len(strSourceFile) - 3), 3).ToUpper = "DLF" Then
                    GetDLFName(strSourceFile)

                End If

                DefaultDir = strSourceFile

                Try
                    ' The plain overload: Mono has no shell progress or overwrite prompts.
                    My.Computer.FileSystem.CopyFile(DefaultDir, saveDlg.FileName)
                    'Begin DAT Files
                    If My.Computer.FileSystem.FileExists(strSourceFile.Replace(Path.GetExtension(strSourceFile), ".dat")) Then

                        ' The .dat path comes from replacing the extension text, e.g.
                        ' "C:\docs\memo.doc" gives "C:\docs\memo.dat"; the copy is named after the
                        ' chosen file name.
                        My.Computer.FileSystem.CopyFile(strSourceFile.Replace(Path.GetExtension(strSourceFile), ".dat"), strDestination & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(saveDlg.FileName) & ".dat")
                        ' The source .dat records where the file went and the destination .dat
                        ' records where it came from.
                        Me.AddDatInfo(strSourceFile.Replace(Path.GetExtension(strSourceFile), ".dat"), 0, "Exported to " & strDestination & Path.DirectorySeparatorChar & Path.GetFileName(strSourceFile))
                        Me.AddDatInfo(strDestination & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(saveDlg.FileName) & ".dat", 0, "Imported from " & DefaultDir)
                    End If
                    'End DAT Files
                Catch ex As Exception
                    ' Any failure for one file is reported and the loop continues with the next
                    ' selected file.
                    MsgBox("An error occured trying to copy the file may already exist in that location.", MsgBoxStyle.Exclamation, "Copy To Location")

                End Try
            Next

        End If

    End Sub


    ''' <summary>
    ''' Sorts the list on the clicked column: a new column sorts ascending and each further click on
    ''' the same column flips the order.
    ''' </summary>
    Private Sub DdmListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles DdmListView1.ColumnClick

        ' e.g. first click on column 2 gives Ascending, a second click gives Descending, then a
        ' click on column 3 gives Ascending again.
        Dim new_sort_column As ColumnHeader = DdmListView1.Columns(e.Column)

        ' Figure out the new sort order.
        Dim new_sort_order As SortOrder
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending.
            new_sort_order = SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sort_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.
                If m_SortingColumnOrder = SortOrder.Ascending Then
                    new_sort_order = SortOrder.Descending
                Else
                    new_sort_order = SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                new_sort_order = SortOrder.Ascending
            End If
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sort_column
        ' Both fields must be stored before sorting so the next click compares against this column
        ' and order.
        m_SortingColumnOrder = new_sort_order

        ' Create a comparer.
        DdmListView1.ListViewItemSorter = New GWLVWSort(e.Column, new_sort_order)


        ' Sort.
        DdmListView1.Sort()
    End Sub


    ''' <summary>
    ''' Opens the one selected document with the system's default handler and logs the opening in
    ''' its .dat file; the Open menu items also route here.
    ''' </summary>
    Private Sub DdmListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DdmListView1.DoubleClick

        ' Opening needs exactly one document; zero or several selections are refused here.
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("Please select exactly one document.", MsgBoxStyle.Exclamation, "Invalid Selection")
            Return
        End If

        Dim strFile As String = DdmListView1.SelectedItems(0).SubItems(5).Text

        ' Unpack DAT password protected files and make sure
        ' user knows about the password
        If Me.CheckPassword(strFile) > 0 Then
            Return

        End If
        If strFile.Substring((Len(strFile) - 3), 3).ToUpper = "DLF" Then
            GetDLFName(strFile)

        End If

        Try
            ' Mono starts no document itself; on Linux the desktop's opener (xdg-open) does.
            If Path.DirectorySeparatorChar = "/"c Then
                ' The path is quoted so a path with spaces reaches xdg-open as one argument.
                Process.Start("xdg-open", """" & strFile & """")
            Else
                Process.Start(strFile)
            End If
            ' The log path is built from the list item's column 5 text, not from strFile after
            ' GetDLFName.
            Me.AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Opened.")

        Catch ex As Exception
            MsgBox("Unable to start " & strFile & ": " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Reports an empty selection with an open-specific message, then hands over to the
    ''' double-click handler, which still rejects multiple selections.
    ''' </summary>
    Private Sub OpenDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenDocumentToolStripMenuItem.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to open.", MsgBoxStyle.Exclamation, "Open Document")
            Return
        Else
            Me.DdmListView1_DoubleClick(DdmListView1, e)
        End If


    End Sub


    ''' <summary>
    ''' Same steps as the Open Document menu item, for a second menu entry.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click


        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to open.", MsgBoxStyle.Exclamation, "Open Document")
            Return
        Else
            Me.DdmListView1_DoubleClick(DdmListView1, e)
        End If


    End Sub

    ''' <summary>
    ''' Puts the selected files on the clipboard as a file-drop list marked for copying, so the
    ''' Paste command copies them.
    ''' </summary>
    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click


        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to copy.", MsgBoxStyle.Exclamation, "Copy to clipboard")
            Return
        End If

        ' The array is sized to the selection count and filled in the same order the loop walks
        ' the selection.
        Dim strFiles(DdmListView1.SelectedItems.Count - 1) As String

        Dim doToClipboard As New DataObject()

        'The preferred data effect is 5 for a copy operation, by the way...
        Dim preferredDropEffectMemoryStream As Stream
        ' Four bytes form the drop-effect value; only the first byte is set, the other three stay
        ' zero.
        Dim dropEffectBytes(3) As Byte
        preferredDropEffectMemoryStream = New MemoryStream(4)
        dropEffectBytes(0) = 5

        Dim i As Long = 0
        For Each item As ListViewItem In DdmListView1.SelectedItems

            Dim strFile As String = item.SubItems(5).Text
            If strFile.Substring((Len(strFile) - 3), 3).ToUpper = "DLF" Then
                GetDLFName(strFile)
            End If

            strFiles(i) = strFile
            i = i + 1
        Next


        'Write the preferred data effect into the memory stream
        preferredDropEffectMemoryStream.Write(dropEffectBytes, 0, dropEffectBytes.Length)

        ' The autoConvert flag lets readers of the clipboard request the file list in compatible
        ' formats.
        doToClipboard.SetData(DataFormats.FileDrop, True, strFiles)
        doToClipboard.SetData("Preferred DropEffect", preferredDropEffectMemoryStream)

        ' Passing True keeps the data on the clipboard after this program exits.
        Clipboard.SetDataObject(doToClipboard, True)

    End Sub

    ''' <summary>
    ''' Same as Copy to Clipboard, except the first drop-effect byte is 2, which Paste reads as a
    ''' move.
    ''' </summary>
    Private Sub TSB_Cut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Cut.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to cut.", MsgBoxStyle.Exclamation, "Cut")
            Return
        End If

        Dim strFiles(DdmListView1.SelectedItems.Count - 1) As String

        Dim doToClipboard As New DataObject()

        'The preferred data effect is 2 for a move operation
        Dim preferredDropEffectMemoryStream As Stream
        Dim dropEffectBytes(3) As Byte
        preferredDropEffectMemoryStream = New MemoryStream(4)
        dropEffectBytes(0) = 2

        Dim i As Long = 0
        For Each item As ListViewItem In DdmListView1.SelectedItems

            Dim strFile As String = item.SubItems(5).Text
            If strFile.Substring((Len(strFile) - 3), 3).ToUpper = "DLF" Then
                GetDLFName(strFile)
            End If

            strFiles(i) = strFile
            i = i + 1
        Next


        'Write the preferred data effect into the memory stream
        preferredDropEffectMemoryStream.Write(dropEffectBytes, 0, dropEffectBytes.Length)

        doToClipboard.SetData(DataFormats.FileDrop, True, strFiles)
        doToClipboard.SetData("Preferred DropEffect", preferredDropEffectMemoryStream)

        Clipboard.SetDataObject(doToClipboard, True)

    End Sub

    ''' <summary>
    ''' Copies or moves the clipboard's files, with their .dat files, into the selected folder and
    ''' logs each in the destination .dat file.
    ''' </summary>
    Private Sub TSB_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Paste.Click

        Dim dropEffectBytes(3) As Byte
        Dim preferredDropEffect As Object = Clipboard.GetData("Preferred DropEffect")
        ' Without a drop-effect entry the bytes stay zero, so the paste is treated as a copy.
        If Not preferredDropEffect Is Nothing Then

            'Read the drop effect bytes from the memory stream
            preferredDropEffect.Position = 0 ' Mono hands back the writer's own stream, left at its end.
            ' Only byte 0 decides the action: 2 moves, any other value, such as 5 from Copy,
            ' copies.
            preferredDropEffect.Read(dropEffectBytes, 0, dropEffectBytes.Length)
        End If


        Dim fileList As System.Collections.Specialized.StringCollection
        Dim File As String

        ' Mono's GetFileDropList casts the FileDrop String() to a StringCollection and throws: it is read as set.
        fileList = New System.Collections.Specialized.StringCollection
        ' fileList is filled once before the loop, so the Clipboard.Clear in the cut branch does
        ' not cut short the remaining files.
        If Clipboard.ContainsFileDropList() Then fileList.AddRange(Clipboard.GetData(DataFormats.FileDrop))

        For Each File In fileList

            If Not (dropEffectBytes(0) = 2) Then
                ' Copy
                Try

                    ' Errors are swallowed; if the file copy fails, the .dat copy is skipped, but
                    ' the log entry below is still written.
                    My.Computer.FileSystem.CopyFile(File, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileName(File))
                    ' Copy DAT File
                    My.Computer.FileSystem.CopyFile(File.Replace(Path.GetExtension(File), ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(File) & ".dat")

                Catch ex As Exception

                End Try
                ' Log DAT Info
                Me.AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(File) & ".dat", 0, "Copied from " & File)


            Else
                'Cut
                Try
                    ' Move File
                    My.Computer.FileSystem.MoveFile(File, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileName(File))
                    ' Move DAT File
                    My.Computer.FileSystem.MoveFile(File.Replace(Path.GetExtension(File), ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(File) & ".dat")

                Catch ex As Exception
                End Try
                ' Log Dat Info
                Me.AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(File) & ".dat", 0, "Cut from " & File)
                ' After a cut the clipboard is emptied, so the same files cannot be pasted again
                ' from their old paths.
                Clipboard.Clear()
            End If

        Next
        ' The list is reloaded once after all files have been handled.
        Me.DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub


    ''' <summary>
    ''' Copies one or more files picked in an open dialog into the selected folder and logs each
    ''' import in its .dat file.
    ''' </summary>
    Private Sub TSB_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Import.Click


        Using dlg As New OpenFileDialog()
            Dim strFile As String
            dlg.CheckFileExists = True
            dlg.CheckPathExists = True
            dlg.Multiselect = True
            dlg.Title = "Import File"
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                For Each strFile In dlg.FileNames
                    ' Each file keeps its own name in the selected folder; a name already there is
                    ' refused and the other files go on. A .dat entry is logged for it even if no
                    ' .dat existed before.
                    Try
                        My.Computer.FileSystem.CopyFile(strFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileName(strFile))
                    Catch ex As IOException
                        ' Only IOException is skipped here; any other exception leaves the
                        ' handler.
                        Continue For
                    End Try
                    ' Log DAT Info
                    Me.AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(strFile) & ".dat", 0, "Imported from " & strFile)

                Next


            End If
        End Using
        ' Forces a garbage collection and waits for finalizers to finish before the list is
        ' reloaded.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Me.DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub

    ''' <summary>
    ''' Reuses the toolbar Import handler by raising its click.
    ''' </summary>
    Private Sub ImportDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportDocumentToolStripMenuItem.Click

        TSB_Import.PerformClick()

    End Sub

    ''' <summary>
    ''' Reuses the Copy To Location handler by raising its click.
    ''' </summary>
    Private Sub CoppyToAnotherLocationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoppyToAnotherLocationToolStripMenuItem.Click

        CopyToLocation_LVW.PerformClick()

    End Sub

    ''' <summary>
    ''' Renames the one selected document and its .dat file, keeping the original extension, and
    ''' logs the rename.
    ''' </summary>
    Private Sub RenameDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameDocumentToolStripMenuItem.Click

        If DdmListView1.SelectedItems.Count <> 1 Then

            MsgBox("This procedure can only be performed on one document at a time.  Please select a single file.", MsgBoxStyle.Exclamation, "Rename Document")
            Return
        End If

        Dim strFile As String = DdmListView1.SelectedItems(0).SubItems(5).Text
        ' A positive result from CheckPassword stops the rename before the name prompt.
        If Me.CheckPassword(strFile) > 0 Then
            Return
        End If

        Dim strNewName As String


        ' The prompt is prefilled with the item's current text; Cancel or empty input leaves the
        ' file unchanged.
        strNewName = InputBox("Enter the new name for this file.", "Rename Document", DdmListView1.SelectedItems(0).Text)
        If Not String.IsNullOrEmpty(strNewName) Then
            Try

                ' The new name gets the old extension, e.g. "memo.doc" renamed to "plan" becomes
                ' "plan.doc" in the selected tree folder.
                Rename(DdmListView1.SelectedItems(0).SubItems(5).Text, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strNewName & Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text))

                ' Column 5 still holds the old path because the list is not reloaded until the
                ' end, so the .dat lookup uses the old name.
                If My.Computer.FileSystem.FileExists(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat")) = True Then
                    Rename(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strNewName & ".dat")

                End If

                ' The entry is written to the .dat under its new name, recording the old file
                ' name.
                Me.AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strNewName & ".dat", 0, "Document Renamed from " & Path.GetFileName(DdmListView1.SelectedItems(0).SubItems(5).Text))

            Catch ex As Exception
                MsgBox("An error occured trying to perfrom this operation.  " & ex.Message, MsgBoxStyle.Critical, "Rename Document")

            End Try


        End If
        ' The list is reloaded whether the rename succeeded, failed or was cancelled.
        Me.DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub

#End Region

End Class
