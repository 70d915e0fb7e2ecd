' Handles the document list's file commands: opening, copying to a chosen place, clipboard
' cut/copy/paste, import, linking, renaming and deleting, plus column sorting and saving and
' loading window and data-path settings. Most handlers read the document's full path from sub-item
' 5 of the selected list items and act on the folder selected in the tree. Alongside each document
' sits a ".dat" file with the same base name, and AddDatInfo appends a line to it after each
' action. Many menu and toolbar entries only forward to one handler through PerformClick, so that
' handler holds the logic. After a change, the list is refilled from the tree's folder with
' ShowFiles.
Imports System.Text
Imports System.Xml.XPath
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.IO
Imports System.IO.File
Imports System.Security.Cryptography
Imports System.Web
Imports Google.Apis.Gmail.v1
Imports DocumentManager.DDM

Partial Public Class DDM
    Inherits System.Windows.Forms.Form

    Private Sub CopyToLocationToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToLocation_LVW.Click
        ' Holds the source path of the item being copied; it is reused for the "Imported from"
        ' entry written to the new .dat file.
        Dim Location As String = ""
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to copy.", vbExclamation, "Copy To Location")
            Exit Sub
        End If

        Dim sfile As New SaveFileDialog
        sfile.CheckPathExists = True
        ' The dialog opens in the folder selected in the tree and suggests the first selected
        ' item's name.
        sfile.InitialDirectory = DdmTree1.getPathFromNode(DdmTree1.SelectedNode)
        sfile.Title = "Select Location To Copy Files To:"
        sfile.FileName = DdmListView1.SelectedItems(0).Text

        If sfile.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Strips the separator and file name from the chosen target to get its folder, e.g.
            ' "D:\out\a.pdf" gives "D:\out"; the copied .dat file goes there.
            Dim fpath As String = sfile.FileName.Replace(Path.DirectorySeparatorChar & System.IO.Path.GetFileName(sfile.FileName), "")

            For Each lvi As ListViewItem In DdmListView1.SelectedItems
                Dim ddmPath As String = lvi.SubItems(5).Text
                'Check to see if file is dlf
                If ddmPath.Substring(Len(ddmPath) - 3, 3).ToUpper = "DLF" Then GetDLFName(ddmPath)
                Location = ddmPath

                Try
                    'perform the copy on the document.
                    My.Computer.FileSystem.CopyFile(Location, sfile.FileName)

                    'copy the dat file if it exists
                    If My.Computer.FileSystem.FileExists(ddmPath.Replace(Path.GetExtension(ddmPath), ".dat")) Then
                        ' The sidecar's path swaps the document's extension for ".dat", e.g.
                        ' "C:\d\a.pdf" becomes "C:\d\a.dat"; it is copied under the target's base
                        ' name.
                        My.Computer.FileSystem.CopyFile(ddmPath.Replace(Path.GetExtension(ddmPath), ".dat"),
                                                        fpath & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(sfile.FileName) & ".dat")
                        ' Both sidecars are logged: the source records the export, and the new
                        ' copy records where it came from.
                        AddDatInfo(ddmPath.Replace(Path.GetExtension(ddmPath), ".dat"), 0, "Exported to " & fpath & Path.DirectorySeparatorChar & Path.GetFileName(ddmPath))
                        'Add info to new dat file.
                        AddDatInfo(fpath & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(sfile.FileName) & ".dat", 0, "Imported from " & Location)
                    End If
                Catch ex As Exception
                    ' Any failure, existing target or not, shows this message and the loop moves
                    ' on to the next selected item.
                    MsgBox("An error occured trying to copy the file may already exist in that location.", MsgBoxStyle.Exclamation, "Copy To Location")
                End Try

            Next
        End If
    End Sub
    
    ''' <summary>
    ''' m_SortingColumn and m_SortOrder keep the last sort between clicks, so each click decides the
    ''' new order from the previous one.
    ''' </summary>
    Private Sub DdmListView1_ColumnClick(sender As System.Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles DdmListView1.ColumnClick
        Dim new_sorting_column As ColumnHeader = DdmListView1.Columns(e.Column)

        Dim sort_order As System.Windows.Forms.SortOrder

        ' Rule: clicking the same column while it is ascending turns it to descending; a first
        ' click, another column, or a descending column gives ascending.
        If (m_SortingColumn Is Nothing) Then
            sort_order = System.Windows.Forms.SortOrder.Ascending

        Else

            If new_sorting_column.Equals(m_SortingColumn) And m_SortOrder = SortOrder.Ascending Then
                sort_order = System.Windows.Forms.SortOrder.Descending
            Else
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If
        End If

        m_SortingColumn = new_sorting_column
        m_SortOrder = sort_order

        'Perform the sort with these new sort options.
        Me.DdmListView1.ListViewItemSorter = New GWLVWSort(e.Column, sort_order)
        DdmListView1.Sort()
    End Sub

    ''' <summary>
    ''' Central open routine; the Open menu entries all call it, so the selection, password and
    ''' logging rules here hold for all of them.
    ''' </summary>
    Private Sub DdmListView1_DoubleClick(sender As System.Object, e As System.EventArgs) Handles DdmListView1.DoubleClick
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("Please select exactly one document.", vbExclamation, "Invalid Selection")
            Return
        End If

        Dim ddmPath As String = DdmListView1.SelectedItems(0).SubItems(5).Text

        ' A positive result from CheckPassword stops the open before anything starts.
        If CheckPassword(ddmPath)>0 Then Return

        If ddmPath.Substring(Len(ddmPath) - 3, 3).ToUpper = "DLF" Then GetDLFName(ddmPath)

        Try
            ' Mono starts no document itself; on Linux the desktop's opener (xdg-open) does.
            If Path.DirectorySeparatorChar = "/"c Then
                System.Diagnostics.Process.Start("xdg-open", """" & ddmPath & """")
            Else
                System.Diagnostics.Process.Start(ddmPath)
            End If
            'Add Doc Opened.
            AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Opened.")

        Catch ex As Exception
            MsgBox("Unable to start " & ddmPath & ": " & ex.Message)
        End Try
    End Sub


    Private Sub OpenDocumentToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenDocumentToolStripMenuItem.Click
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to open.", vbExclamation, "Open Document")
            Exit Sub
        End If
        ' Passes the list as sender; the double-click handler also checks for exactly one item, so
        ' this only adds a clearer message when nothing is selected.
        DdmListView1_DoubleClick(DdmListView1, e)
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to open.", vbExclamation, "Open Document")
            Exit Sub
        End If
        DdmListView1_DoubleClick(DdmListView1, e)
    End Sub


    ''' <summary>
    ''' Puts the selected files on the clipboard as a file drop, marked as a copy for the paste
    ''' handler and other programs.
    ''' </summary>
    Private Sub CopyToClipboardToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to copy.", vbExclamation, "Copy to clipboard")
            Exit Sub
        End If

        'Copy this item to the clipboard as a file
        Dim sa As String() = New String(DdmListView1.SelectedItems.Count - 1) {}

        ' The "Preferred DropEffect" format is a 4-byte DROPEFFECT value; only its first byte is
        ' set, as the value is small.
        Dim dataObj As New DataObject()
        Dim moveEffect As Byte() = New Byte(3) {}
        Dim dropEffect As New System.IO.MemoryStream(4)

        Dim cnt As Long = 0
        'Convert dlf files.


        For Each li As ListViewItem In DdmListView1.SelectedItems
            Dim pth As String = li.SubItems(5).Text
            If pth.Substring(Len(pth) - 3, 3).ToUpper = "DLF" Then GetDLFName(pth)
            sa(cnt) = pth
            cnt += 1
        Next
        ' 5 is DROPEFFECT_COPY (1) plus DROPEFFECT_LINK (4); TSB_Paste treats any value other than
        ' 2 as a copy.
        moveEffect(0) = 5
        dropEffect.Write(moveEffect, 0, moveEffect.Length)

        dataObj.SetData(DataFormats.FileDrop, True, sa)
        dataObj.SetData("Preferred DropEffect", dropEffect)

        ' The True argument keeps the data on the clipboard after the program exits.
        Clipboard.SetDataObject(dataObj, True)
    End Sub


    ''' <summary>
    ''' Same as the clipboard copy above, except the drop effect marks the files to be moved.
    ''' </summary>
    Private Sub TSB_Cut_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Cut.Click
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to cut.", vbExclamation, "Cut")
            Exit Sub
        End If

        'Copy this item to the clipboard as a file
        Dim sa As String() = New String(DdmListView1.SelectedItems.Count - 1) {}

        Dim dataObj As New DataObject()
        Dim moveEffect As Byte() = New Byte(3) {}
        Dim dropEffect As New System.IO.MemoryStream(4)

        Dim cnt As Long = 0
        For Each li As ListViewItem In DdmListView1.SelectedItems
            Dim pth As String = li.SubItems(5).Text
            If pth.Substring(Len(pth) - 3, 3).ToUpper = "DLF" Then GetDLFName(pth)
            sa(cnt) = pth
            cnt += 1
        Next

        ' 2 is DROPEFFECT_MOVE, the value TSB_Paste checks to move instead of copy.
        moveEffect(0) = 2
        dropEffect.Write(moveEffect, 0, moveEffect.Length)

        dataObj.SetData(DataFormats.FileDrop, True, sa)
        dataObj.SetData("Preferred DropEffect", dropEffect)

        Clipboard.SetDataObject(dataObj, True)
    End Sub

    ''' <summary>
    ''' Reads the drop effect and file list back from the clipboard and copies or moves each file,
    ''' with its .dat sidecar, into the tree's selected folder.
    ''' </summary>
    Private Sub TSB_Paste_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Paste.Click
        Dim moveEffect As Byte() = New Byte(3) {}
        Dim obj As Object = Clipboard.GetData("Preferred DropEffect")

        ' With nothing stored, moveEffect stays all zero, which is not 2, so the files are copied.
        If obj IsNot Nothing Then
            ' obj is late bound as Object, so Position and Read are resolved at run time against
            ' the stream.
            obj.Position = 0 ' Mono hands back the writer's own stream, left at its end.
            obj.Read(moveEffect, 0, moveEffect.Length)
        End If

        ' Mono's GetFileDropList casts the FileDrop String() to a StringCollection and throws: it is read as set.
        Dim fileDropList As New System.Collections.Specialized.StringCollection
        ' The file names are copied into a local collection first, so clearing the clipboard
        ' during a move does not affect the rest of the loop.
        If Clipboard.ContainsFileDropList() Then fileDropList.AddRange(Clipboard.GetData(DataFormats.FileDrop))
        For Each filePath As String In fileDropList
            If (moveEffect(0) <> 2) Then
                ' copy
                Try
                    'perform the copy on the document.
                    My.Computer.FileSystem.CopyFile(filePath, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileName(filePath))

                    'copy the dat file if it exists
                    My.Computer.FileSystem.CopyFile(filePath.Replace(Path.GetExtension(filePath), ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(filePath) & ".dat")

                Catch
                    'Catch for overwrite
                End Try

                'Add info to new dat file.
                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(filePath) & ".dat", 0, "Copied from " & filePath)
            Else
                ' move
                Try
                    ' Moves the document and then its sidecar to the same base name in the target
                    ' folder.
                    My.Computer.FileSystem.MoveFile(filePath, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileName(filePath))

                    My.Computer.FileSystem.MoveFile(filePath.Replace(Path.GetExtension(filePath), ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(filePath) & ".dat")

                Catch
                    'Catch for overwrite
                End Try

                'Add info to new dat file.
                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(filePath) & ".dat", 0, "Cut from " & filePath)
                ' Clearing after a move keeps the same cut from being pasted a second time.
                Clipboard.Clear()
            End If
        Next
        'Repopulate the listview
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    ''' <summary>
    ''' Copies chosen files into the tree's selected folder and starts a .dat log for each one that
    ''' was copied.
    ''' </summary>
    Private Sub TSB_Import_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Import.Click
        Using ofile As New OpenFileDialog
            ofile.CheckFileExists = True
            ofile.CheckPathExists = True
            ofile.Multiselect = True
            ofile.Title = "Import File"
            If ofile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each fname As String In ofile.FileNames
                    'Copy file(s); a name already there is refused and the other files go on.
                    Try
                        My.Computer.FileSystem.CopyFile(fname, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileName(fname))
                    Catch ex As IOException
                        ' A file whose copy raises IOException gets no .dat entry; other exception
                        ' types are not caught here.
                        Continue For
                    End Try
                    'Add info to new dat file.
                    AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(fname) & ".dat", 0, "Imported from " & fname)
                Next
            End If
        End Using

        ' Forces a garbage collection and waits for finalizers to finish before the list is
        ' refilled.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        'Repopulate the listview
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub ImportDocumentToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ImportDocumentToolStripMenuItem.Click
        ' Forwards to the toolbar import so both entries share one routine.
        TSB_Import.PerformClick()
    End Sub

    Private Sub CoppyToAnotherLocationToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CoppyToAnotherLocationToolStripMenuItem.Click
        CopyToLocation_LVW.PerformClick()
    End Sub

    ''' <summary>
    ''' Renames the single selected document and its sidecar inside the tree's selected folder,
    ''' keeping the extension.
    ''' </summary>
    Private Sub RenameDocumentToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RenameDocumentToolStripMenuItem.Click
        'Check to make sure only 1 item is selected.
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("This procedure can only be performed on one document at a time.  Please select a single file.", vbExclamation, "Rename Document")
            Exit Sub
        End If

        Dim ddmPath As String = DdmListView1.SelectedItems(0).SubItems(5).Text
        Dim strResponse As String

        If CheckPassword(ddmPath) > 0 Then Exit Sub

        ' The current display text is the default answer; Cancel or an empty answer returns "",
        ' which leaves the file untouched but still refreshes the list.
        strResponse = InputBox("Enter the new name for this file.", "Rename Document", DdmListView1.SelectedItems(0).Text)

        If String.IsNullOrEmpty(strResponse) = False Then
            'Rename the file.
            Try
                ' The new name gets the old extension, e.g. "C:\d\a.pdf" with answer "b" becomes
                ' "C:\d\b.pdf" and its sidecar "C:\d\b.dat".
                Rename(DdmListView1.SelectedItems(0).SubItems(5).Text, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strResponse & System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text))
                'Rename the dat if it exists.
                If My.Computer.FileSystem.FileExists(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat")) Then
                    Rename(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strResponse & ".dat")
                End If

                'Add renamed info to dat file.
                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & strResponse & ".dat", 0, "Document Renamed from " & Path.GetFileName(DdmListView1.SelectedItems(0).SubItems(5).Text))

            Catch ex As Exception
                MsgBox("An error occured trying to perfrom this operation.  " & ex.Message, vbCritical, "Rename Document")
            End Try
        End If
        'Repopulate the listview
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    ''' <summary>
    ''' Deletes the selected entries; for a .DLF entry only that file is removed, as the prompt
    ''' states.
    ''' </summary>
    Private Sub DeleteDocumentToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteDocumentToolStripMenuItem.Click
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to delete.", vbExclamation, "Delete Document")
            Exit Sub
        End If

        Dim ddmPath As String = DdmListView1.SelectedItems(0).SubItems(5).Text
        ' CheckPassword runs once, on the first selected item, before the loop.
        If CheckPassword(ddmPath) > 0 Then Exit Sub

        For Each lvi As ListViewItem In DdmListView1.SelectedItems
            ddmPath = lvi.SubItems(5).Text

            If ddmPath.Substring(Len(ddmPath) - 3, 3).ToUpper = "DLF" Then
                Dim resp As Microsoft.VisualBasic.MsgBoxResult = MsgBox("This will only delete the DDM reference to this file.  The original file will NOT be deleted.  Continue?", vbQuestion + vbYesNo, "Delete Linked File")
                ' Answering No ends the whole handler, so later items are not deleted and the list
                ' is not refilled.
                If resp = MsgBoxResult.No Then Exit Sub
            End If

            Try
                ' Mono has neither the Recycle Bin nor the shell's dialog: the file is deleted.
                My.Computer.FileSystem.DeleteFile(ddmPath)

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next
        'Repopulate the listview
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    ''' <summary>
    ''' Shows the PDF-only menu entries only when the right-clicked item's path ends in ".PDF", in
    ''' any case.
    ''' </summary>
    Private Sub DdmListView1_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles DdmListView1.MouseClick
        If e.Button.Equals(Windows.Forms.MouseButtons.Right) Then
            Dim lvi As ListViewItem = DdmListView1.GetItemAt(e.X, e.Y)
            If lvi IsNot Nothing AndAlso lvi.SubItems(5).Text.ToUpper.EndsWith(".PDF") Then
                MergeFilesToolStripMenuItem.Visible = True
                ' The clicked item is kept in the menu entry's Tag for the merge handler to read
                ' later.
                MergeFilesToolStripMenuItem.Tag = lvi
                AppendToPDFToolStripMenuItem.Visible = True
            Else
                MergeFilesToolStripMenuItem.Visible = False
                AppendToPDFToolStripMenuItem.Visible = False
            End If
        End If
    End Sub

    Private Sub OpenToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles OpenToolStripMenuItem1.Click
        ' These one-line handlers route duplicate menu and toolbar entries to one shared handler
        ' each.
        DdmListView1_DoubleClick(DdmListView1, e)
    End Sub

    Private Sub RenameToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles RenameToolStripMenuItem2.Click
        RenameDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub RenameToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Rename_LVW.Click
        RenameDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub DeleteToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem2.Click
        DeleteDocumentToolStripMenuItem.PerformClick()
    End Sub


    Private Sub ExportToNewLocationToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExportToNewLocationToolStripMenuItem.Click
        CopyToLocation_LVW.PerformClick()
    End Sub

    Private Sub EmailToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EmailToolStripMenuItem.Click
        AttachToEmailToolStripMenuItem.PerformClick()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        CopyToClipboardToolStripMenuItem.PerformClick()
    End Sub

    Private Sub CutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CutToolStripMenuItem.Click
        TSB_Cut.PerformClick()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        TSB_Paste.PerformClick()
    End Sub

    ''' <summary>
    ''' Each linked file gets a small ".DLF" file in the tree's folder instead of a copy of the file
    ''' itself.
    ''' </summary>
    Private Sub TSB_Link_File_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Link_File.Click
        'Show file dialog
        Dim ofile As New OpenFileDialog
        ofile.CheckFileExists = True
        ofile.CheckPathExists = True
        ofile.Multiselect = True
        ofile.Title = "Link File"
        If ofile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each fname As String In ofile.FileNames
                ' The link name adds ".DLF" to the full file name, e.g. "report.pdf" gives
                ' "report.pdf.DLF".
                Dim dfname As String = System.IO.Path.GetFileName(fname) & ".DLF"
                Dim f As Long = FreeFile()
                FileOpen(f, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & Path.DirectorySeparatorChar & dfname, OpenMode.Output)
                ' Writes the extension without its dot followed directly by the full path, e.g.
                ' "pdfC:\docs\report.pdf"; OpenMode.Output overwrites an existing link of the same
                ' name.
                Print(f, Path.GetExtension(fname).TrimStart(".") & fname)
                FileClose(f)
            Next
        End If

        'Repopulate the listview
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    Private Sub OptionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OptionToolStripMenuItem.Click
        Dim setupForm As New SetupOptions
        setupForm.ShowDialog()

        ' Reloads settings with False, so the data path is read again but the window size and
        ' state stay as they are.
        GetSettings(False)

        ' A dpcReturn of -1 from the options form rebuilds the tree from dataPath and selects its
        ' first root node.
        If setupForm.dpcReturn = -1 Then
            DdmTree1.BuildTree(dataPath)

            DdmTree1.SelectedNode = DdmTree1.Nodes(0)

            DataPathStatusBar.Text = dataPath
        End If

    End Sub


    ''' <summary>
    ''' Width, height and the last selected tree path go to the current user's registry key; the
    ''' maximized flag goes to DMSSetup.INI in the program folder.
    ''' </summary>
    Private Sub SaveSettings()
        Microsoft.Win32.Registry.SetValue(
      "HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM",
      "Width",
      Me.Width)

        Microsoft.Win32.Registry.SetValue(
      "HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM",
      "Height",
      Me.Height)

        Dim maxState As Long
        If Me.WindowState = FormWindowState.Maximized Then
            ' Stored as -1 or 0; GetSettings maximizes for any value other than 0.
            maxState = -1
        Else
            maxState = 0
        End If

        WritePrivateProfileString("Dimensions", "Maximized", CStr(maxState), exeDir.TrimEnd("\") & "\DMSSetup.INI")

        If Not IsNothing(DdmTree1.SelectedNode) Then
            Microsoft.Win32.Registry.SetValue(
            "HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM",
            "SearchFolder",
            DdmTree1.SelectedNode.FullPath)
        End If
    End Sub


    ''' <summary>
    ''' Works out the data path and status menu each time; with onOpen True it also restores window
    ''' size and state.
    ''' </summary>
    Private Sub GetSettings(onOpen As Boolean)
        Dim sb As New StringBuilder(512)
        Dim changelogpath() As String = {""}
        Dim sArray() As String


        GetPrivateProfileString("Belritec Document Manager", "Data Path", "\BelritecDDM\", sb, sb.Capacity, exeDir & "\DMSSetup.INI")
        ' An empty value or a folder that does not exist falls back to the program folder with a
        ' trailing separator.
        If sb.ToString.Trim = "" Or Not My.Computer.FileSystem.DirectoryExists(sb.ToString.Trim) Then
            pdataPath = exeDir.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Else
            pdataPath = sb.ToString.Trim
        End If

        ' A root-relative path gets the program's drive, e.g. exeDir "D:\App" and "\Data\" give
        ' "D:\Data\"; a path starting with "\\" is a network path and stays as it is.
        If pdataPath.StartsWith("\") And Not pdataPath.StartsWith("\\") Then

            pdataPath = System.IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pdataPath
        End If

        ' Ensures exactly one trailing separator, e.g. "D:\Data" becomes "D:\Data\".
        pdataPath = pdataPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' The Scan form (DorteMex.exe) reads the program folder and data path from its DortemexStatus.
        Global.DorteMex.DortemexStatus.exeDir = exeDir
        ' The scan form's shared status class reads these two values, so they must be set before
        ' it is used.
        Global.DorteMex.DortemexStatus.dataPath = pdataPath
        DataPathStatusBar.Text = pdataPath.ToUpper
        If My.Computer.FileSystem.FileExists(Path.Combine(Application.StartupPath, "DocumentStatus.txt")) Then
            Dim bufferText As String = My.Computer.FileSystem.ReadAllText(Path.Combine(Application.StartupPath, "DocumentStatus.txt"))
            ' Lines are split on CRLF and shifted down one place after a blank first entry; the
            ' last split piece is dropped, e.g. "Draft\r\nFinal\r\n" gives menu items "", "Draft",
            ' "Final".
            Dim sresult As String() = Split(bufferText, vbCrLf)
            ReDim changelogpath(sresult.GetUpperBound(0))
            changelogpath(0) = ""
            Array.Copy(sresult, 0, changelogpath, 1, sresult.Length - 1)
            StatusToolStripMenuItem.DropDownItems.Clear()
            For Each pnt As String In changelogpath
                StatusToolStripMenuItem.DropDownItems.Add(pnt)
            Next
        End If

        If onOpen = True Then
            'Get last known size
            Dim wRegress As Long = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM", "Width", 800)
            ' A value read as Nothing converts to 0, so a zero or missing size keeps the current
            ' dimension.
            If wRegress <> Nothing AndAlso wRegress <> 0 Then
                Me.Width = wRegress
            End If

            Dim hRegress As Long = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Belritec Software\DDM", "Height", 600)
            If hRegress <> Nothing AndAlso hRegress <> 0 Then
                Me.Height = hRegress
            End If

            'Fix for when values are way too small to see.
            If Me.Width < 700 Then
                Me.Width = 700
            End If
            If Me.Height < 400 Then
                Me.Height = 400
            End If

            'Set Maximized
            GetPrivateProfileString("Dimensions", "Maximized", "0", sb, sb.Capacity, exeDir & "\DMSSetup.INI")
            ' Val reads the INI text as a number, so the -1 written by SaveSettings maximizes the
            ' window.
            If Val(sb.ToString.Trim) <> 0 Then
                Me.WindowState = Windows.Forms.FormWindowState.Maximized
            End If
        End If
    End Sub


    Private Sub TSB_Exit_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Exit.Click
        Me.Close()
    End Sub

    Private Sub TSB_Help_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Help.Click
        ' The help file is expected in the program folder; on Linux the desktop's opener (xdg-open) opens it.
        If Path.DirectorySeparatorChar = "/"c Then
            Process.Start("xdg-open", """" & Path.Combine(exeDir, "DMS.CHM") & """")
        Else
            Process.Start(Path.Combine(exeDir, "DMS.CHM"))
        End If
    End Sub

End Class
