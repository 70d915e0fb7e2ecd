Public Class DDMListView

    Private currentFolder As String

    Private docNameMin As Long = 120
    Private typeMin As Long = 50
    Private lastMin As Long = 130
    Private descMin As Long = 0

    Private draggedFiles As System.Collections.Specialized.StringCollection

    Private moveDragFlag As Boolean

    Public Property moveFlag() As Boolean
        Get
            Return moveDragFlag
        End Get
        Set(ByVal Value As Boolean)
            moveDragFlag = Value
        End Set
    End Property

    Private statusMin As Long = 60
    Private rightMouse As Boolean

    Public Property rightButton() As Boolean
        Get
            Return rightMouse
        End Get
        Set(ByVal Value As Boolean)
            rightMouse = Value
        End Set
    End Property

    Public Sub ShowFiles(ByVal passedFolder As String)
        currentFolder = passedFolder
        Me.Items.Clear()
        Me.BeginUpdate()
        Dim DirInfo As System.IO.DirectoryInfo
        Dim FileList As System.IO.FileInfo()
        Dim Fil As System.IO.FileInfo
        Dim Extension As String
        Dim itemR As System.Windows.Forms.ListViewItem
        Dim status1 As String
        'gets info from the dat file associated with a file
        Dim ddmLineInput, ddmFileType, ddmDescription, ddmStatus As String
        Dim fNum As Integer
        ' The Clients folder under the data path always shows an empty list. The comparison
        ' ignores case, and a trailing backslash on the data path is trimmed, so it matches
        ' whether or not the data path ends in one.
        If passedFolder.ToUpper = System.IO.Path.Combine(DDM.dataPath.ToUpper, "CLIENTS") Then

        Else
            DirInfo = New System.IO.DirectoryInfo(passedFolder)
            ' If the folder cannot be listed, the list stays empty. EndUpdate must still run to
            ' balance the BeginUpdate above.
            Try
                FileList = DirInfo.GetFiles()
            Catch e As Exception
                Me.EndUpdate()
                Exit Sub

            End Try
            For Each Fil In FileList
                ' .dat and .ddmpsp side files are never listed themselves.
                If System.IO.Path.GetExtension(Fil.Name).ToUpper = ".DAT" Or System.IO.Path.GetExtension(Fil.Name).ToUpper = ".DDMPSP" Then
                Else

                    ' Any name whose last three characters are DLF, in any case, is a link file.
                    ' The first three characters of its first line give the linked type: a first
                    ' line starting "PDF" shows "Linked - PDF".
                    If Fil.Name().ToUpper.EndsWith("DLF") Then
                        'links to a file
                        fNum = FreeFile()
                        FileOpen(fNum, Fil.FullName, OpenMode.Input)
                        ddmLineInput = If(EOF(fNum), "", LineInput(fNum))
                        Extension = "Linked - " + Strings.Left(ddmLineInput, 3)
                        FileClose(fNum)
                    Else
                        Extension = Fil.Extension.ToString()
                    End If
                    ddmFileType = ""
                    ddmDescription = ""
                    ddmStatus = ""
                    If System.IO.Path.HasExtension(Fil.FullName) Then
                        ' The side file has the same path with the extension swapped, e.g.
                        ' C:\Docs\report.pdf reads C:\Docs\report.dat.
                        If My.Computer.FileSystem.FileExists(Fil.FullName.Replace(System.IO.Path.GetExtension(Fil.FullName), ".dat")) Then
                            fNum = FreeFile()
                            FileOpen(fNum, Fil.FullName.Replace(System.IO.Path.GetExtension(Fil.FullName), ".dat"), OpenMode.Input)

                            ' The side file is read as triples of type, description and status.
                            ' Reading stops at the first triple whose type is "Description", so
                            ' its values are shown. With no such triple, the last one read is
                            ' kept. With no side file, all three stay empty.
                            Do Until EOF(fNum)
                                Input(fNum, ddmFileType)
                                Input(fNum, ddmDescription)
                                Input(fNum, ddmStatus)
                                If ddmFileType <> "Description" Then
                                ElseIf ddmFileType = "Description" Then
                                    Exit Do
                                End If

                            Loop
                            FileClose(fNum)
                        End If
                    End If
                    itemR = New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(Fil.Name()))
                    ' 2 means password protected and 1 means signed. This is checked for every
                    ' listed file, not only PDFs.
                    Dim fileIsSigned As Long = isSigned(Fil.FullName)
                    Select Case fileIsSigned
                        Case 2
                            Extension = "Encrypted " + Extension
                        Case 1
                            Extension = "Signed " + Extension
                    End Select
                    itemR.SubItems.Add(Extension & " File")
                    itemR.SubItems.Add(Fil.LastWriteTime().ToString())
                    itemR.SubItems.Add(ddmDescription)
                    status1 = ""
                    ' Status is stored as an index into the Status menu's items, and a negative or
                    ' too-large index shows blank. An empty status has Val 0, so it shows the
                    ' first menu item whenever the menu has any.
                    If DDM.StatusToolStripMenuItem.DropDownItems.Count > CInt(Val(ddmStatus)) And (Val(ddmStatus) >= 0) Then
                        status1 = DDM.StatusToolStripMenuItem.DropDownItems(CInt(Val(ddmStatus))).Text
                    End If
                    itemR.SubItems.Add(status1)
                    itemR.SubItems.Add(Fil.FullName())
                    Me.Items.Add(itemR)
                End If
            Next
            DirInfo = Nothing
            Fil = Nothing

            FileList = Nothing
            ' Columns are fitted to content, then held to their minimums. Column 3 (Description)
            ' is resized separately below.
            Me.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            If Me.Columns(0).Width < docNameMin Then Me.Columns(0).Width = docNameMin
            If Me.Columns(1).Width < typeMin Then Me.Columns(1).Width = typeMin
            If Me.Columns(2).Width < lastMin Then Me.Columns(2).Width = lastMin
            If Me.Columns(4).Width < statusMin Then Me.Columns(4).Width = statusMin
            ' Column 5 holds the full path. It stays hidden but is what dragging reads.
            Me.Columns(5).Width = 0

            Dim EventR As EventArgs
            EventR = New EventArgs
            ' The fixed columns have changed, so Description is refitted to the remaining width.
            DDMListView_SizeChanged(Me, EventR)
            Me.Sort()
        End If
        Me.EndUpdate()
    End Sub
    Private Sub DDMListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        'Purpose:   Accepts the dragged items when dragging is switched on
        'Inputs:    sender - Control that this code resides in
        '           e - the drag and drop information
        'Output:    Nothing
        'Narrative: If dragging is switched on, allows all drag effects and records whether
        '           the right mouse button is held so the drop can offer a copy/move menu.

        If DDM.TSB_Drag_On.Visible Then
            ' Bit 2 of KeyState is the right mouse button. It decides whether the drop shows the
            ' Copy/Move menu.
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
        'Purpose:   Copies files into selected file when the item is dropped into the listview
        'Inputs:    sender - Control that this code resides in
        '           e - the drag and drop information
        'Output:    Nothing
        'Narrative: Inputs the DataFormats written as a byte array in the Object() written by the Drag Source
        '           and converts them into a DataObject.  Gets an array of strings with each string being the
        '           full path to a file that has been selected and dragged by the user and puts it into a collection.
        '           This collection is then interated through and each file is copied/moved (depending on
        '           the drag effect) to the folder selected in the treenode.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim data As New DataObject(DataFormats.FileDrop, e.Data.GetData(DataFormats.FileDrop))
            ' Levels 0 and 1 are cabinets and drawers. Files may only be dropped into deeper
            ' nodes.
            If DDM.DdmTree1.SelectedNode.Level > 1 Then
                If rightButton Then
                    ' For a right-button drop, the files are kept and the menu decides.
                    ' rightButton is cleared by the menu handlers or by the menu closing, not
                    ' here.
                    ' Mono's GetFileDropList casts the FileDrop String() to a StringCollection and throws: it is read as set.
                    Dim strCollection As New System.Collections.Specialized.StringCollection
                    strCollection.AddRange(data.GetData(DataFormats.FileDrop))
                    DragDropMenu.Show(e.X, e.Y)
                    draggedFiles = strCollection
                    Exit Sub
                Else
                    For Each strItem As String In data.GetData(DataFormats.FileDrop)
                        Try
                            ' Only an effect of exactly Move moves. Any other effect copies.
                            If (e.Effect = DragDropEffects.Move) Then
                                ' The target is the selected node's folder plus the file name.
                                ' Each file is tried separately, so one failure is reported
                                ' without stopping the rest.
                                My.Computer.FileSystem.MoveFile(strItem, DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(strItem))
                            Else
                                My.Computer.FileSystem.CopyFile(strItem, DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(strItem))
                            End If
                        Catch ex As Exception
                            MsgBox("An error occured trying to copy " + strItem + " to " + DDM.DdmTree1.SelectedNode.Text + ".  " + ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
                        End Try

                    Next
                    ' Reload so the dropped files appear.
                    ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))
                End If
            Else
                MsgBox("Cannot drag items into Cabinets or Drawers.  ", MsgBoxStyle.Critical, "Drag and Drop")
            End If
            rightButton = False
        End If


    End Sub
    Private Sub DDMListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles MyBase.ItemDrag
        'Purpose: Initiates the drag operation of the file node
        'Inputs:    sender - Control that this code resides in
        '           e - the drag and drop information
        'Output:    Nothing
        'Narrative: Gets an array of the filepaths of each of the selected fields and converts it to a FileDrop
        '           so that it can be dragged to other programs.  Initiates the drag operation
        Dim stringArray(Me.SelectedItems.Count - 1) As String
        Dim count As Long = 0
        For Each itmE As ListViewItem In Me.SelectedItems
            ' Column 5 carries the full path set in ShowFiles.
            stringArray(count) = itmE.SubItems(5).Text
            count += 1
        Next
        Dim data As New DataObject(DataFormats.FileDrop, stringArray)
        ' DoDragDrop blocks until the drag ends, so moveFlag is True only while this control's own
        ' drag is in progress.
        moveFlag = True
        Me.DoDragDrop(data, DragDropEffects.All)
        moveFlag = False
        ' Reload afterwards, since a move out may have removed listed files.
        ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))
    End Sub
    Private Sub DDMListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Purpose:   Performs the function that the associated Ctrl Keys matches to
        'Inputs:    sender - Control that this code resides in
        '           e - the keyboard information
        'Output:    Nothing
        'Narrative: Gets the keycode and matches that to a function

        Select Case e.KeyCode
            Case Keys.Enter
                DDM.OpenDocumentToolStripMenuItem.PerformClick()
            Case Keys.Delete
                DDM.DeleteToolStripMenuItem2.PerformClick()
            Case Keys.C And e.Control
                DDM.CopyToClipboardToolStripMenuItem.PerformClick()
            Case Keys.V And e.Control
                DDM.PasteToolStripMenuItem.PerformClick()
            Case Keys.X And e.Control
                DDM.CutToolStripMenuItem.PerformClick()
            Case Keys.A And e.Control
                For Each itm As ListViewItem In Me.Items
                    itm.Selected = True
                Next
        End Select
    End Sub

    Private Sub DDMListView_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        'Purpose:   Sets the description column to fill the rest of the screen
        'Inputs:    sender - Control that this code resides in
        '           e - the event information
        'Output:    Nothing
        'Narrative: Calculates the current width of all of the columns except the Description column
        '           Then sets the description column to take the rest of the available screen size, minus
        '           5 so that the horizontal scroll bar does not show.
        Dim sumWidth As Long
        ' Description is skipped by header text but set by index 3, so that column must keep both
        ' its text and its position.
        For Each itm As ColumnHeader In Me.Columns
            If itm.Text <> "Description" Then
                sumWidth = sumWidth + itm.Width
            End If
        Next

        ' For example, a width of 800 with other columns of 120, 50, 130, 60 and 0 gives
        ' Description 800 - 360 - 5 = 435.
        Me.Columns(3).Width = Me.Width - sumWidth - 5
    End Sub
    Private Sub CancelDragItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelDragItem.Click
        draggedFiles = Nothing
        rightButton = False
    End Sub

    Private Sub DragDropMenu_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles DragDropMenu.Closed
        ' After an item click, that item's handler clears the state itself and still needs
        ' draggedFiles. Other ways of closing discard the pending drop here.
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            draggedFiles = Nothing
            rightButton = False
        End If

    End Sub

    Private Sub MoveDragItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDragItem.Click
        'Purpose:   Moves the file to where ever the user drops
        'Inputs:    sender - the menu item clicked
        '           e - the event information
        'Output:    Nothing
        'Narrative: Gets the collection and moves every file to where ever the user dragged and 
        '           dropped.
        For Each strItem As String In draggedFiles
            Try
                My.Computer.FileSystem.MoveFile(strItem, DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(strItem))
            Catch ex As Exception
                MsgBox("An error occured trying to copy " + strItem + " to " + DDM.DdmTree1.SelectedNode.Text + ".  " + ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
            End Try

        Next
        draggedFiles = Nothing
        rightButton = False
        ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))
    End Sub

    Private Sub CopyDragItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyDragItem.Click
        'Purpose:   Copies the file to where ever the user drops
        'Inputs:    sender - the menu item clicked
        '           e - the event information
        'Output:    Nothing
        'Narrative: Gets the collection and copies every file to where ever the user dragged and 
        '           dropped.
        For Each strItem As String In draggedFiles
            Try
                My.Computer.FileSystem.CopyFile(strItem, DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(strItem))
            Catch ex As Exception
                MsgBox("An error occured trying to copy " + strItem + " to " + DDM.DdmTree1.SelectedNode.Text + ".  " + ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")

            End Try
        Next
        draggedFiles = Nothing
        rightButton = False
        ShowFiles(DDM.DdmTree1.getPathFromNode(DDM.DdmTree1.SelectedNode))
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub DDMListView_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles Me.QueryContinueDrag
        ' A drop the target took no effect for (dragging off) comes as Cancel, and stays one.
        If e.Action <> DragAction.Cancel Then e.Action = DragAction.Drop
        ' Mono's KeyState holds no mouse buttons, so a button still down is asked for.
        If Not (e.KeyState And -1) = 0 Or Control.MouseButtons <> Windows.Forms.MouseButtons.None Then
            e.Action = DragAction.Continue
        ElseIf (e.KeyState And Keys.RButton) <> 0 Then
            e.Action = DragAction.Continue
        End If
    End Sub
    ''' <summary>
    ''' Returns 2 if the file is password protected, 1 if it has a digital signature field,
    ''' otherwise 0. The password check comes first because loading below passes an empty password.
    ''' </summary>
    Private Function isSigned(ByVal fileName As String) As Long
        Dim sigNum As Long = 0
        Dim debExe As DocumentManager.DebenuPDFLibraryDLL1011.PDFLibrary
        ' A new library instance is created for each file checked.
        debExe = New DocumentManager.DebenuPDFLibraryDLL1011.PDFLibrary("QuickPDF10.dll")

        Dim cnt As Long
        cnt = debExe.UnlockKey("YOUR_QUICKPDF_LICENSE_KEY")

        If DocumentManager.TypePassword.hasPassword(fileName, DDM.FileType.PDF) = True Then
            Return 2
        End If
        debExe.LoadFromFile(fileName, "")
        For i As Integer = 0 To debExe.FormFieldCount()
            If debExe.GetFormFieldType(i) = 6 Then  'digital signature fields are type 6
                sigNum = 1
                Return sigNum
            End If
        Next
        debExe = Nothing
        Return sigNum
    End Function
End Class
