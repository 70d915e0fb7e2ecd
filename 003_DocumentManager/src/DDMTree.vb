' Shows a data folder as a tree with one node per directory, loads children lazily as nodes
' expand, searches folder names on a background worker, and moves or copies folders and files by
' drag and drop. BuildTree sets the root path that every node's FullPath is appended to, so it
' must run before expansion, search or drops. Expansion keeps one level loaded ahead of what is
' visible, and unread nodes under Clients hold a marker child. Search starts the worker; its
' progress reports collect matching paths on the UI thread and select the first one, and repeat
' calls with the same text step through the rest. The drag handlers share lastNode and rightButton
' to highlight the target, and a right-button file drop hands the move or copy to a context menu.
Partial Public Class DDMTree

    ''' <summary>
    ''' Root directory with exactly one trailing separator, so ddmPath &amp; node.FullPath gives the
    ''' node's absolute directory; it is empty until BuildTree runs.
    ''' </summary>
    Private ddmPath As String
    ''' <summary>
    ''' Node currently highlighted under the drag pointer; DragOver sets it, and DragLeave and
    ''' DragDrop restore its colours.
    ''' </summary>
    Private lastNode As TreeNode
    ''' <summary>
    ''' Absolute paths of search matches in the order the worker reported them; Search resets it to
    ''' an empty array before each new search.
    ''' </summary>
    Private foundFolders() As String
    Private rightMouse As Boolean

    ''' <summary>
    ''' Set by DragEnter when the right mouse button starts the drag, read by DragDrop to choose the
    ''' context menu, and cleared after every drop, leave or menu action.
    ''' </summary>
    Public Property rightButton() As Boolean
        Get
            Return rightMouse
        End Get
        Set(ByVal value As Boolean)
            rightMouse = value
        End Set
    End Property


    Sub New()
        MyBase.New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Image indexes match tree depth: 0 for top-level nodes, 1 for level-one nodes and 2 for
        ' anything deeper, as AddDirectories and AddDirectories2 choose.
        Dim ilButtons As New ImageList
        With ilButtons.Images
            .Add(My.Resources.CABINET_16x16)
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
        End With

        Me.ImageList = ilButtons
        ' Sorted keeps children in alphabetical order however AddRange or Add inserts them.
        Me.Sorted = True
        ddmPath = ""
    End Sub

    Sub New(ByVal dataPath As String)
        MyBase.New()
        InitializeComponent()

        Me.ImageList = New ImageList
        With Me.ImageList.Images
            .Add(My.Resources.CABINET_16x16)
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
        End With
        Me.Sorted = True
        ' Unlike the parameterless constructor, this one sets ddmPath and fills the tree straight
        ' away.
        BuildTree(dataPath)
    End Sub

    Protected Overrides Sub OnAfterCollapse(ByVal tvcea As System.Windows.Forms.TreeViewEventArgs)
        Me.BeginUpdate()
        Me.SuspendLayout()

        Dim tnChild As TreeNode
        ' Collapsing a node also collapses its children, so reopening it shows them closed rather
        ' than in their earlier expanded state.
        For Each tnChild In tvcea.Node.Nodes
            tnChild.Collapse()
        Next

        Me.ResumeLayout()
        Me.EndUpdate()
    End Sub

    Protected Overrides Sub OnBeforeExpand(ByVal tvcea As System.Windows.Forms.TreeViewCancelEventArgs)
        Me.BeginUpdate()
        ' Clients nodes load lazily through marker children; every other branch was already filled
        ' one level deep by BuildTree, so only its grandchildren are read here.
        If tvcea.Node.FullPath.ToUpper.StartsWith("CLIENTS") Then
            ' Below level 2 the node's children are already real, loaded when its parent expanded,
            ' so only their children need reading to keep one level ahead.
            If tvcea.Node.Level > 2 Then
                ' The marker is removed only when it is the sole child, so a node that already
                ' holds real folders is left untouched.
                If tvcea.Node.Nodes.Count = 1 And tvcea.Node.Nodes.Item(0).Text = "Dummy<>DDMTreeNode" Then
                    tvcea.Node.Nodes.Clear()
                End If

                Dim firstNode As TreeNode
                For Each firstNode In tvcea.Node.Nodes
                    AddDirectories2(firstNode)
                Next
            ElseIf tvcea.Node.Level = 2 Then
                AddDirectories2(tvcea.Node)
                Dim j As TreeNode
                For Each j In tvcea.Node.Nodes
                    AddDirectories2(j)
                Next
            Else
                ' Levels 0 and 1 under Clients are reread on every expand, and AddDirectories
                ' gives each child a marker so it still shows an expand button.
                tvcea.Node.Nodes.Clear()
                AddDirectories(tvcea.Node)
            End If
        Else
            Dim j As TreeNode
            For Each j In tvcea.Node.Nodes
                AddDirectories2(j)
            Next
        End If

        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Walks every directory beneath the node breadth-first with a queue, adding each one as a
    ''' direct child whose key and text are its full path, starting with the node's own path.
    ''' </summary>
    Public Function getFolderList(ByVal tn As TreeNode) As IEnumerable
        Dim path As String = ddmPath & tn.FullPath
        Dim iLevel As Integer = tn.Level

        Dim pathQueue As New Queue(Of String)
        pathQueue.Enqueue(path)

        While pathQueue.Count > 0
            path = pathQueue.Dequeue
            Select Case iLevel
                Case 0
                    ' Level 0 nodes get the drawer image (1); any deeper node gets the folder
                    ' image (2).
                    tn.Nodes.Add(path, path, 1, 1)
                Case 1
                    tn.Nodes.Add(path, path, 2, 2)
                Case Else
                    tn.Nodes.Add(path, path, 2, 2)
            End Select

            For Each subDir As String In System.IO.Directory.GetDirectories(path)
                pathQueue.Enqueue(subDir)
            Next
        End While
    End Function

    ''' <summary>
    ''' Replaces the node's children with one node per subdirectory and no markers; if the directory
    ''' cannot be read, the exception is swallowed and the node is left with no children because it
    ''' was cleared first.
    ''' </summary>
    Public Sub AddDirectories2(ByVal tn As TreeNode)
        tn.Nodes.Clear()
        ' Starts with 5001 slots and grows by 2000 whenever the count reaches the upper bound, so
        ' a directory with 7000 subfolders needs two enlargements.
        Dim tnChild(5000) As TreeNode
        Dim iCount As Int32 = 0
        Try
            ' FullPath uses the tree's "\" separator, which is swapped for the platform separator
            ' before being joined to ddmPath.
            Dim di As New System.IO.DirectoryInfo(ddmPath & tn.FullPath.Replace("\", System.IO.Path.DirectorySeparatorChar))
            Dim iLevel As Int32 = tn.Level
            Dim diChild As System.IO.DirectoryInfo
            For Each diChild In di.GetDirectories
                If iCount = UBound(tnChild) Then
                    ReDim Preserve tnChild(UBound(tnChild) + 2000)
                End If

                If iLevel = 0 Then
                    tnChild(iCount) = New TreeNode(diChild.Name, 1, 1)
                Else
                    tnChild(iCount) = New TreeNode(diChild.Name, 2, 2)
                End If
                iCount = iCount + 1
            Next

            ' Trims the array to the folders actually found so AddRange gets no empty slots; with
            ' no subdirectories nothing is added.
            ReDim Preserve tnChild(0 To iCount - 1)
            tn.Nodes.AddRange(tnChild)
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as AddDirectories2, except every new child gets a marker node so it shows an expand
    ''' button before its own folders are read.
    ''' </summary>
    Public Sub AddDirectories(ByVal tn As TreeNode)
        tn.Nodes.Clear()
        Dim tnChild(5000) As TreeNode
        Dim iCount As Int32 = 0
        Try
            Dim di As New System.IO.DirectoryInfo(ddmPath & tn.FullPath.Replace("\", System.IO.Path.DirectorySeparatorChar))
            Dim iLevel As Int32 = tn.Level
            Dim diChild As System.IO.DirectoryInfo

            For Each diChild In di.GetDirectories

                If iCount = UBound(tnChild) Then
                    ReDim Preserve tnChild(UBound(tnChild) + 2000)
                End If

                If iLevel = 0 Then
                    tnChild(iCount) = New TreeNode(diChild.Name, 1, 1)
                    tnChild(iCount).Nodes.Add("Dummy<>DDMTreeNode")
                Else
                    tnChild(iCount) = New TreeNode(diChild.Name, 2, 2)
                    tnChild(iCount).Nodes.Add("Dummy<>DDMTreeNode")
                End If
                iCount = iCount + 1
            Next

            ReDim Preserve tnChild(0 To iCount - 1)
            tn.Nodes.AddRange(tnChild)
        Catch e As Exception
        End Try
    End Sub

    Public Sub BuildTree(ByVal datapath As String)
        Me.BeginUpdate()
        Me.SuspendLayout()

        Nodes.Clear()
        ddmPath = datapath
        ' Trailing backslashes or separators are stripped and exactly one separator is added back,
        ' e.g. "D:\Data\\" becomes "D:\Data\", so paths joined to it never double up.
        ddmPath = ddmPath.TrimEnd(New Char() {"\"c, System.IO.Path.DirectorySeparatorChar}) + System.IO.Path.DirectorySeparatorChar

        If My.Computer.FileSystem.DirectoryExists(datapath) Then
            Dim diTemp As New System.IO.DirectoryInfo(datapath)
            Dim diParent As System.IO.DirectoryInfo
            Dim aryDirParent() As System.IO.DirectoryInfo

            Try
                aryDirParent = diTemp.GetDirectories
            Catch e As Exception
                ' If the root cannot be listed, the tree stays empty.
                Exit Sub
            End Try

            For Each diParent In aryDirParent
                ' Three top-level folder names, compared case-insensitively, are left out of the
                ' tree.
                If diParent.Name.ToUpper <> "SERVPACK" And diParent.Name.ToUpper <> "DORTEMEX" And diParent.Name.ToUpper <> "WELRARIO" Then
                    Dim tnParent As TreeNode = New TreeNode(diParent.Name)
                    ' Clients is the only top-level node filled lazily; it gets a marker so it can
                    ' expand, and it becomes the selected node.
                    If diParent.Name.ToUpper = "CLIENTS" Then
                        tnParent.Nodes.Add("Dummy<>DDMTreeNode")
                    End If

                    Nodes.Add(tnParent)

                    If diParent.Name.ToUpper = "CLIENTS" Then
                        SelectedNode = tnParent
                    Else
                        ' Every other top-level folder has its drawers read now, which is why
                        ' OnBeforeExpand only needs to fill grandchildren outside Clients.
                        AddDirectories2(tnParent)
                    End If
                End If
            Next
        End If

        Me.ResumeLayout()
        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and searches folder names breadth-first under ddmPath, matching
    ''' the search text as a case-insensitive substring; each match is sent through ReportProgress
    ''' with 1 for the first and 0 for later ones.
    ''' </summary>
    Private Sub backgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        Dim FolderName As String = CType(e.Argument, String)
        Dim diTemp As New System.IO.DirectoryInfo(ddmPath)
        Dim aryFolders(1000) As String
        Dim i As Long = 0
        Dim e2 As Long = 0
        Dim found As Long = 0
        ' The top level is scanned first; folders whose full path contains SERVPACK are neither
        ' reported nor queued, so their subtrees are never searched.
        For Each diParent As System.IO.DirectoryInfo In diTemp.GetDirectories
            ' Cancellation is checked before each directory, which lets Search stop a running
            ' search quickly when the text changes.
            If BackgroundWorker1.CancellationPending = True Then
                e.Cancel = True
                Return
            Else
                'Check all top level folders for match
                If InStr(diParent.FullName.ToString.ToUpper, "SERVPACK") = 0 Then
                    If InStr(diParent.Name.ToString.ToUpper, FolderName.ToUpper) Then
                        If found = 0 Then
                            BackgroundWorker1.ReportProgress(1, diParent.FullName)
                            found = 1
                        Else
                            BackgroundWorker1.ReportProgress(0, diParent.FullName)
                        End If
                    End If

                    'Dynamically populate the all folders array
                    If i = UBound(aryFolders) Then
                        ' The queue grows by 1000 slots when full, so it never limits how many
                        ' folders can be visited.
                        ReDim Preserve aryFolders(UBound(aryFolders) + 1000)
                    End If
                    aryFolders(i) = diParent.FullName
                    i = i + 1
                End If
            End If
        Next

        ' aryFolders doubles as a queue: e2 reads from the front while i appends at the back, and
        ' an unused slot holds Nothing, which VB compares equal to "", so the loop ends once every
        ' queued folder has been read.
        While aryFolders(e2) <> ""
            Dim diChildren As New System.IO.DirectoryInfo(aryFolders(e2))
            ' An unreadable folder makes GetDirectories throw, which ends the worker and arrives
            ' in RunWorkerCompleted as e.Error.
            For Each diChild As System.IO.DirectoryInfo In diChildren.GetDirectories
                If BackgroundWorker1.CancellationPending = True Then
                    e.Cancel = True
                    Return
                Else
                    If InStr(diChild.Name.ToString.ToUpper, FolderName.ToUpper) Then
                        If found = 0 Then
                            BackgroundWorker1.ReportProgress(1, diChild.FullName)
                            found = 1
                        Else
                            BackgroundWorker1.ReportProgress(0, diChild.FullName)
                        End If
                    End If
                    If i = UBound(aryFolders) Then
                        ReDim Preserve aryFolders(UBound(aryFolders) + 1000)
                    End If
                    aryFolders(i) = diChild.FullName
                    i = i + 1
                End If
            Next
            e2 = e2 + 1
        End While
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each match and appends it to foundFolders, which Search must have
    ''' reset to an empty array before the worker started.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ReDim Preserve foundFolders(0 To UBound(foundFolders) + 1)
        foundFolders(UBound(foundFolders)) = e.UserState.ToString

        If e.ProgressPercentage = 1 Then
            ' Only the first match is selected automatically; later matches wait for repeat Search
            ' calls. Removing ddmPath.Length characters leaves a path relative to the root, such
            ' as "Clients\A\Acme".
            selectTreeNodeFromPath(e.UserState.ToString.Remove(0, ddmPath.Length))
        End If

    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' A folder that cannot be read ends the search, and its error is shown.
        If e.Error IsNot Nothing Then
            MsgBox("Search Failed: " & e.Error.Message, MsgBoxStyle.Critical, "Search")
            Exit Sub
        End If
        ' Only a search that ended normally with no matches shows this message and clears DDM's
        ' search box; a cancelled search stays silent.
        If UBound(foundFolders) = -1 And e.Cancelled = False Then
            MsgBox("Finished Searching.", MsgBoxStyle.Information, "Search")
            DDM.TextBox1.Clear()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Last text passed to Search, used to tell a new search from a request for the next match.
    ''' </summary>
    Dim prevString As String
    ''' <summary>
    ''' Index in foundFolders of the match currently selected; index 0 was selected by the worker's
    ''' first report.
    ''' </summary>
    Dim searchPtr As Long
    Public Sub Search(ByVal searchString As String)
        Dim diTop As New System.IO.DirectoryInfo(ddmPath)

        ' New text starts a fresh search; the same text moves to the next stored match.
        If searchString <> prevString Then

            ' Spins until the old worker has stopped, pumping messages so its completion event can
            ' run and IsBusy can clear; RunWorkerAsync would fail if started while it is still
            ' busy.
            While BackgroundWorker1.IsBusy
                BackgroundWorker1.CancelAsync()
                Threading.Thread.Sleep(0)
                Application.DoEvents()
            End While
            searchPtr = 0
            ReDim foundFolders(-1)
            prevString = searchString
            BackgroundWorker1.RunWorkerAsync(searchString)
        Else
            If UBound(foundFolders) = -1 Then Exit Sub
            ' With matches A, B and C, the first search selects A, the next two calls select B and
            ' C, and a fourth call shows one of the messages below.
            If searchPtr <> foundFolders.GetUpperBound(0) Then
                searchPtr = searchPtr + 1
                selectTreeNodeFromPath(foundFolders(searchPtr).Remove(0, ddmPath.Length))
            Else
                If BackgroundWorker1.IsBusy Then
                    MsgBox("Still searching for: " & prevString & ".  No more found yet.", MsgBoxStyle.Information, "Search")
                Else
                    MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
                    DDM.TextBox1.Clear()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the node for a path relative to the root by walking down from the top, matching one
    ''' name per level case-insensitively and expanding each match, so OnBeforeExpand loads the next
    ''' level before it is searched.
    ''' </summary>
    Public Sub selectTreeNodeFromPath(ByVal nodePath As String)
        nodePath = nodePath.ToUpper.Replace(DDM.dataPath.ToUpper, "")

        Dim nodeNames() As String = nodePath.Split(New Char() {"\"c, System.IO.Path.DirectorySeparatorChar})
        Dim tnc As TreeNodeCollection = Nodes
        Dim count As Long = 0
        Dim limit As Long = nodeNames.Length
        Dim oldTNC As TreeNodeCollection = Nothing
        Me.BeginUpdate()
        ' The walk stops when a level has no children, when no child matches (tnc is unchanged, so
        ' it equals oldTNC), or when a node is one level deeper than the path has names.
        While (tnc.Count <> 0) And (tnc.Equals(oldTNC) = False)
            oldTNC = tnc
            For Each tn As TreeNode In tnc
                ' For "CLIENTS\A\ACME" the names have length 3; once the walk reaches ACME's
                ' children, at level 3, it is complete and stops.
                If tn.Level = nodeNames.Length Then
                    Exit While
                Else
                    If tn.Text.ToUpper = nodeNames(tn.Level).ToUpper Then
                        SelectedNode = tn
                        tn.Expand()
                        tnc = tn.Nodes
                        Exit For
                    End If
                End If
            Next
        End While
        Me.EndUpdate()
        If Not IsNothing(Me.SelectedNode) Then
            Me.SelectedNode.EnsureVisible()
        End If

        ' Focus goes back to the tree so the selection highlight shows after a search started from
        ' elsewhere.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Needs ddmPath from BuildTree; with it empty, the result is just the node's relative
    ''' FullPath.
    ''' </summary>
    Public Function getPathFromNode(ByVal tn As TreeNode) As String
        Dim path As String
        path = ddmPath & tn.FullPath.Replace("\", System.IO.Path.DirectorySeparatorChar)
        Return path
    End Function

    Private Sub DDMTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim tvw As TreeView = CType(sender, TreeView)
        ' DragEventArgs coordinates are in screen space, so they are converted before hit-testing
        ' the node under the pointer.
        Dim pt As New Point(e.X, e.Y)
        Dim ptCoord As Point = tvw.PointToClient(pt)

        Dim destinationNode As TreeNode = CType(sender, TreeView).GetNodeAt(ptCoord)

        ' Three payloads are handled: a tree node dragged within this tree, selected items from
        ' DDM's list view, and files dropped from outside.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim nodeToCopy As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            Try
                ' The directory moves on disk first; the tree nodes change only if that succeeds,
                ' so a failed move leaves the tree matching the disk.
                My.Computer.FileSystem.MoveDirectory(getPathFromNode(nodeToCopy), getPathFromNode(destinationNode) + System.IO.Path.DirectorySeparatorChar + nodeToCopy.Text)
            Catch ex As Exception
                MsgBox("An error occured trying to move " & nodeToCopy.Text & " to " & destinationNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
                Exit Sub
            End Try
            ' The clone carries its child nodes, and the original is removed afterwards so the
            ' folder shows up once, under its new parent.
            destinationNode.Nodes.Add(nodeToCopy.Clone)
            destinationNode.Expand()
            nodeToCopy.Remove()

        ElseIf e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", False) Then
            ' Files may only land in level 2 or deeper nodes; levels 0 and 1 are the cabinets and
            ' drawers.
            If destinationNode.Level > 1 Then
                For Each item As ListViewItem In DDM.DdmListView1.SelectedItems()
                    Try
                        ' SubItems(5) of each list view row holds the file's full path; each file
                        ' is moved on its own, so one failure is reported and the rest still move.
                        My.Computer.FileSystem.MoveFile(item.SubItems(5).Text, getPathFromNode(destinationNode) + System.IO.Path.DirectorySeparatorChar + System.IO.Path.GetFileName(item.SubItems(5).Text))
                    Catch ex As Exception
                        MsgBox("An error occured trying to move " & item.Text & " to " & destinationNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
                    End Try
                Next
            Else
                MsgBox("Cannot drag items into Cabinets or Drawers.  ", MsgBoxStyle.Critical, "Drag and Drop")
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim dataObj As New DataObject(DataFormats.FileDrop, e.Data.GetData(DataFormats.FileDrop))

            If destinationNode.Level > 1 Then

                ' A right-button drop only shows the Move/Copy/Cancel menu at the drop point and
                ' returns, leaving the highlight and rightButton for the menu handlers to reset.
                If rightButton = True Then

                    ' Mono's GetFileDropList casts the FileDrop String() to a StringCollection and throws: it is read as set.
                    Dim fileList As New System.Collections.Specialized.StringCollection
                    fileList.AddRange(dataObj.GetData(DataFormats.FileDrop))
                    DragDropContext1.files = fileList
                    DragDropContext1.destinationNode = destinationNode
                    DragDropContext1.Show(e.X, e.Y)
                    Exit Sub
                Else
                    For Each filePath As String In dataObj.GetData(DataFormats.FileDrop)
                        Try
                            ' A left-button drop moves the files when the drag effect is Move and
                            ' copies them otherwise.
                            If e.Effect = DragDropEffects.Move Then
                                My.Computer.FileSystem.MoveFile(filePath, getPathFromNode(destinationNode) + System.IO.Path.DirectorySeparatorChar + System.IO.Path.GetFileName(filePath))
                            Else
                                My.Computer.FileSystem.CopyFile(filePath, getPathFromNode(destinationNode) + System.IO.Path.DirectorySeparatorChar + System.IO.Path.GetFileName(filePath))
                            End If
                        Catch ex As Exception
                            MsgBox("An error occured trying to copy " & filePath & " to " & destinationNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
                        End Try
                    Next
                End If
            Else
                MsgBox("Cannot drag items into Cabinets or Drawers.  ", MsgBoxStyle.Critical, "Drag and Drop")
            End If
        End If
        ' The highlighted target takes back its parent's colours, or the tree's own colours for a
        ' top-level node.
        If Not IsNothing(destinationNode.Parent) Then
            destinationNode.BackColor = destinationNode.Parent.BackColor
            destinationNode.ForeColor = destinationNode.Parent.ForeColor
        Else
            destinationNode.BackColor = Me.BackColor
            destinationNode.ForeColor = Me.ForeColor
        End If
        lastNode = Nothing
        rightButton = False
        ' The list view is refreshed for the selected node, not the drop target, so it shows any
        ' change to the folder being viewed.
        DDM.DdmListView1.ShowFiles(getPathFromNode(SelectedNode))
    End Sub

    Private Sub DDMTree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Drops are only accepted while DDM's drag toggle button is visible.
        If DDM.TSB_Drag_On.Visible = True Then
            Dim button As Boolean

            ' Bit 2 of KeyState is the right mouse button.
            button = (e.KeyState And 2) = 2

            If button = True Then
                rightButton = True

                e.Effect = DragDropEffects.All

            Else

                ' The list view's moveFlag makes a left-button drag default to a move instead of
                ' allowing every effect.
                If DDM.DdmListView1.moveFlag = True Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.All
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the last highlighted node when the pointer leaves the tree without dropping.
    ''' </summary>
    Private Sub DDMTree_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        If Not IsNothing(lastNode) Then
            If Not IsNothing(lastNode.Parent) Then
                lastNode.BackColor = lastNode.Parent.BackColor
                lastNode.ForeColor = lastNode.Parent.ForeColor
            Else
                lastNode.BackColor = Me.BackColor
                lastNode.ForeColor = Me.ForeColor

            End If
            rightButton = False
        End If

    End Sub

    Private Sub DDMTree_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        If DDM.TSB_Drag_On.Visible = True Then
            Dim tvw As TreeView = CType(sender, TreeView)
            Dim pt As New Point(e.X, e.Y)
            Dim ptCoord As Point = tvw.PointToClient(pt)

            Dim hoverNode As TreeNode = CType(sender, TreeView).GetNodeAt(ptCoord)
            If IsNothing(hoverNode) Then
                Exit Sub
            End If
            If IsNothing(lastNode) Then
                hoverNode.BackColor = SystemColors.Highlight
                hoverNode.ForeColor = SystemColors.HighlightText
                lastNode = hoverNode
            ElseIf Not hoverNode.Equals(lastNode) Then
                ' Before the new node is highlighted, the old one takes its colours, which are
                ' still the normal ones, so only one node stays highlighted.
                lastNode.BackColor = hoverNode.BackColor
                lastNode.ForeColor = hoverNode.ForeColor
                hoverNode.BackColor = SystemColors.Highlight
                hoverNode.ForeColor = SystemColors.HighlightText
                lastNode = hoverNode

            End If
        End If
    End Sub

    Private Sub DDMTree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        If DDM.TSB_Drag_On.Visible = True Then
            ' Drags the node itself as the data, which DragDrop recognises by its TreeNode format
            ' and handles as a folder move.
            DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    Private Sub CancelDragItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelDragMenuItem.Click
        Dim destinationNode As TreeNode = DragDropContext1.destinationNode
        ' The menu only opens for level 2 or deeper targets, so the target always has a parent to
        ' copy colours from.
        destinationNode.BackColor = destinationNode.Parent.BackColor
        destinationNode.ForeColor = destinationNode.Parent.ForeColor
        DragDropContext1.files = Nothing
        rightButton = False
    End Sub

    Private Sub MoveDragItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDragMenuItem.Click
        Dim destinationNode As TreeNode = DragDropContext1.destinationNode
        ' Uses the file list and target stored when the right-button drop opened the menu; every
        ' file is moved on its own, so a failure reports it and the loop goes on.
        For Each filePath As String In DragDropContext1.files
            Try
                My.Computer.FileSystem.MoveFile(filePath, getPathFromNode(DragDropContext1.destinationNode) + System.IO.Path.DirectorySeparatorChar + System.IO.Path.GetFileName(filePath))
            Catch ex As Exception
                MsgBox("An error occured trying to copy " & filePath & " to " & DDM.DdmTree1.SelectedNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
            End Try
        Next
        destinationNode.BackColor = destinationNode.Parent.BackColor
        destinationNode.ForeColor = destinationNode.Parent.ForeColor
        DragDropContext1.files = Nothing
        rightButton = False
        DDM.DdmListView1.ShowFiles(getPathFromNode(SelectedNode))
    End Sub

    ''' <summary>
    ''' Same as the move handler, but the files are copied and the originals stay where they were.
    ''' </summary>
    Private Sub CopyDragItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyDragMenuItem.Click
        Dim destinationNode As TreeNode = DragDropContext1.destinationNode
        For Each filePath As String In DragDropContext1.files
            Try
                My.Computer.FileSystem.CopyFile(filePath, getPathFromNode(DragDropContext1.destinationNode) + System.IO.Path.DirectorySeparatorChar + System.IO.Path.GetFileName(filePath))
            Catch ex As Exception
                MsgBox("An error occured trying to copy " & filePath & " to " & DDM.DdmTree1.SelectedNode.Text & ".  " & ex.Message, MsgBoxStyle.Critical, "Drag and Drop Error")
            End Try
        Next
        destinationNode.BackColor = destinationNode.Parent.BackColor
        destinationNode.ForeColor = destinationNode.Parent.ForeColor
        DragDropContext1.files = Nothing
        rightButton = False
        DDM.DdmListView1.ShowFiles(getPathFromNode(SelectedNode))
    End Sub

    Private Sub DDMTree_QueryContinueDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles Me.QueryContinueDrag

        ' Any set KeyState bit, from a mouse button or a modifier key, keeps the drag going. It
        ' drops once all of them are released. Mono's KeyState holds no mouse buttons, so a button
        ' still down is asked for.
        ' A drop the target took no effect for (dragging off) comes as Cancel, and stays one.
        If e.Action <> DragAction.Cancel Then e.Action = DragAction.Drop

        If (e.KeyState And -1) <> 0 Or Control.MouseButtons <> Windows.Forms.MouseButtons.None Then
            e.Action = DragAction.[Continue]
        ElseIf (e.KeyState And 2) <> 0 Then
            e.Action = DragAction.[Continue]
        End If

    End Sub

    ''' <summary>
    ''' Closing the menu any way other than by an item, such as Escape or a click elsewhere, is
    ''' treated as a cancel; item clicks do their own cleanup.
    ''' </summary>
    Private Sub DragDropContext1_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles DragDropContext1.Closed
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            Dim destinationNode As TreeNode = DragDropContext1.destinationNode
            destinationNode.BackColor = destinationNode.Parent.BackColor
            destinationNode.ForeColor = destinationNode.Parent.ForeColor
            DragDropContext1.files = Nothing
            rightButton = False
        End If
    End Sub

    Private Sub DDMTree_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Select Case e.KeyCode
            Case Keys.Delete
                ' Delete runs DDM's delete menu item, so the key and the menu do the same thing.
                DDM.DeleteToolStripMenuItem1.PerformClick()
        End Select

    End Sub

    Public Function selectedClientFolder() As String
        Dim path As String
        Dim clientFolder As String
        path = SelectedNode.FullPath
        ' Returns the third part of the selected node's FullPath, the level 2 name:
        ' "Clients\A\Acme\Tax" gives "Acme". The selected node must be at level 2 or deeper, or
        ' the index is out of range.
        clientFolder = Split(path, "\")(2)

        selectedClientFolder = clientFolder
    End Function

    Public Function GetClientFolderFromPath(ByVal path As String) As String
        Dim path2 As String
        Dim clientFolder As String
        ' Strips the root from an absolute path and takes the third part of what is left;
        ' "D:\Data\Clients\A\Acme\x.doc" with root "D:\Data\" gives "Acme". Splitting on "\" only
        ' works with backslash paths.
        path2 = path.Replace(ddmPath, "")
        clientFolder = Split(path2, "\")(2)

        Return clientFolder
    End Function

    Public Function GetClientFoldersPathFromNode(ByVal tn As TreeNode) As String
        Dim path As String
        Dim newPath As String
        path = tn.FullPath
        Dim i As Integer = 0
        newPath = ""
        ' Rebuilds the first three FullPath parts, each followed by "\": "Clients\A\Acme\Tax"
        ' gives "Clients\A\Acme\", which is then joined to ddmPath with platform separators. The
        ' node must be at level 2 or deeper.
        Do
            newPath = newPath + Split(path, "\")(i) + "\"
            i = i + 1
        Loop While i < 3

        path = System.IO.Path.Combine(ddmPath, newPath.Replace("\", System.IO.Path.DirectorySeparatorChar))
        GetClientFoldersPathFromNode = path
    End Function
End Class
