' Shows a folder tree of client documents. Each root node stands for one record of a fixed-width
' index file, for a client added singly, or for a shared General folder, and each node's Tag holds
' the directory it shows. BuildTree reads the index and creates the roots. AddDirectories2 and
' AddDirectories fill in children from disk, and OnBeforeExpand loads one level ahead as the user
' opens nodes. A BackgroundWorker search walks the folders breadth-first, the UI thread gathers
' its matches in foundFolders, and calling Search again with the same text steps through them.
' Drag and drop moves or copies folders and files on disk, and several members reach into the DDM
' form for paths, the list view and menu items.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.AccessControl
Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' A tree control whose node Tags are directory paths and whose root nodes carry a client key in
''' Name. Most methods get a node's folder from its Tag, so a node without a Tag breaks
''' getPathFromNode and anything built on it.
''' </summary>
Public Class DDMTree
    ''' <summary>
    ''' Base data folder used to build client paths and to root the search. BuildTree and
    ''' loadSingleClient strip a trailing "\" and then any trailing "#" from it.
    ''' </summary>
    Private ddmPath As String   'path to data folder for DDM
    ''' <summary>
    ''' The node currently painted with the highlight colors during a drag. DragOver sets it,
    ''' DragLeave restores its colors, and DragDrop clears it.
    ''' </summary>
    Private lastNode As TreeNode

#Region "CustomItems"
    ''' <summary>
    ''' Paths reported by the search, in the order the worker found them. Search resets it to an
    ''' empty array before each new search, and ProgressChanged appends to it.
    ''' </summary>
    Private foundFolders() As String
#End Region

#Region "Properties"
    ''' <summary>
    ''' True while a drag that began with the right mouse button is in progress. DragDrop then shows
    ''' the copy/move menu instead of acting at once.
    ''' </summary>
    Private rightMouse As Boolean
    Property rightButton As Boolean
        Get
            Return rightMouse
        End Get
        Set(value As Boolean)
            rightMouse = value
        End Set
    End Property
#End Region

#Region "Subs and Functions"

#Region "Class Initializations"
    ''' <summary>
    ''' Parameterless form: it sets up the folder icon and sorting and takes the data path from DDM,
    ''' but it builds no nodes. BuildTree must be called before the tree shows anything.
    ''' </summary>
    Sub New()
        InitializeComponent()
        Dim ImageList1 As New System.Windows.Forms.ImageList
        ImageList1.Images.Add(My.Resources.FOLDER16x16)
        ImageList = ImageList1
        Sorted = True
        ddmPath = DDM.dataPath
    End Sub
    ''' <summary>
    ''' Builds the whole tree at once from the given data folder and index folder.
    ''' </summary>
    Sub New(ByVal dataPath As String, ByVal dbfPath As String)
        InitializeComponent()
        ImageList = New System.Windows.Forms.ImageList
        ImageList.Images.Add(My.Resources.FOLDER16x16)
        Sorted = True
        BuildTree(dataPath, dbfPath)
    End Sub
    ''' <summary>
    ''' Collapsing a node also collapses each of its direct children, so the next time it opens they
    ''' show closed. BeginUpdate/EndUpdate keep the tree from repainting for every child.
    ''' </summary>
    Protected Overrides Sub OnAfterCollapse(ByVal tvcea As System.Windows.Forms.TreeViewEventArgs)
        BeginUpdate()
        SuspendLayout()
        For Each tn As TreeNode In tvcea.Node.Nodes
            tn.Collapse()
        Next
        ResumeLayout()
        EndUpdate()
    End Sub
    ''' <summary>
    ''' Selecting a node that points at an existing folder opens it, which runs OnBeforeExpand and
    ''' loads the next level.
    ''' </summary>
    Private Sub DDMTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterSelect
        If My.Computer.FileSystem.DirectoryExists(e.Node.Tag) Then
            e.Node.Expand()
        End If
    End Sub
    ''' <summary>
    ''' Loads children lazily just before a node opens. Nodes already have their own children, so
    ''' this fills in their grandchildren, and each child then shows an expander only if it has
    ''' subfolders. FullPath is built from node texts, so the "CLIENTS" test depends on the text of
    ''' the root.
    ''' </summary>
    Protected Overrides Sub OnBeforeExpand(ByVal tvcea As System.Windows.Forms.TreeViewCancelEventArgs)
        BeginUpdate()
        If tvcea.Node.FullPath.ToUpper.StartsWith("CLIENTS") Then
            If tvcea.Node.Level > 2 Then
                ' A lone "Dummy<>DDMTreeNode" child is the placeholder AddDirectories puts in. It
                ' must go before the loop, or the loop would try to read a folder from a node that
                ' has no Tag.
                If tvcea.Node.Nodes.Count = 1 And tvcea.Node.Nodes(0).Text = "Dummy<>DDMTreeNode" Then tvcea.Node.Nodes.Clear()
                For Each tn As TreeNode In tvcea.Node.Nodes
                    AddDirectories2(tn)
                Next
            Else
                ' At level 2 the node's own children are rebuilt from disk first, and then each
                ' new child is filled one level ahead.
                If tvcea.Node.Level = 2 Then
                    AddDirectories2(tvcea.Node)
                    For Each tn As TreeNode In tvcea.Node.Nodes
                        AddDirectories2(tn)
                    Next
                Else
                    ' Levels 0 and 1 are reloaded with placeholder children only, which is cheaper
                    ' than reading two levels of folders.
                    tvcea.Node.Nodes.Clear()
                    AddDirectories(tvcea.Node)
                End If
            End If
        Else
            ' Outside "CLIENTS", every child gets its own subfolders so the expanders on this
            ' level are correct.
            For Each tn As TreeNode In tvcea.Node.Nodes
                AddDirectories2(tn)
            Next
        End If
        EndUpdate()
    End Sub
    ''' <summary>
    ''' Replaces tn's children with one node per subfolder of tn.Tag, adding no placeholders. The
    ''' array starts with 101 slots and grows by 200 whenever i reaches the upper bound: at the
    ''' 101st folder (i = 100) it becomes 301 slots. It is then trimmed to i entries. With no
    ''' subfolders, ReDim to -1 gives an empty array and nothing is added. Any error, such as a
    ''' missing or unreadable folder, is swallowed, and because the children were cleared first the
    ''' node is left empty.
    ''' </summary>
    Sub AddDirectories2(tn As TreeNode)
        tn.Nodes.Clear()
        Dim tnArray(100) As TreeNode
        Dim i As Integer = 0
        Dim nodeLevel As Integer
        Try
            Dim tmpDir As New IO.DirectoryInfo(tn.Tag)
            nodeLevel = tn.Level
            For Each dir As IO.DirectoryInfo In tmpDir.GetDirectories()
                If i = UBound(tnArray) Then ReDim Preserve tnArray(UBound(tnArray) + 200)
                If nodeLevel = 0 Then
                    tnArray(i) = New TreeNode(dir.Name, 0, 0)
                    tnArray(i).Tag = dir.FullName
                Else
                    tnArray(i) = New TreeNode(dir.Name, 0, 0)
                    tnArray(i).Tag = dir.FullName
                End If
                i += 1
            Next
            ReDim Preserve tnArray(i - 1)
            tn.Nodes.AddRange(tnArray)
            Return
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as AddDirectories2 but starts at 5001 slots, grows by 2000, and gives each new child a
    ''' "Dummy&lt;&gt;DDMTreeNode" placeholder. The placeholder makes the child show an expander
    ''' without its folder being read; OnBeforeExpand removes it later.
    ''' </summary>
    Sub AddDirectories(tn As TreeNode)
        tn.Nodes.Clear()
        Dim tnArray(5000) As TreeNode
        Dim i As Integer = 0
        Dim nodeLevel As Integer
        Try
            Dim tmpDir As New IO.DirectoryInfo(getPathFromNode(tn))
            nodeLevel = tn.Level
            For Each dir As IO.DirectoryInfo In tmpDir.GetDirectories()
                If i = UBound(tnArray) Then ReDim Preserve tnArray(UBound(tnArray) + 2000)
                If nodeLevel = 0 Then
                    tnArray(i) = New TreeNode(dir.Name, 0, 0)
                    tnArray(i).Tag = dir.FullName
                    tnArray(i).Nodes.Add("Dummy<>DDMTreeNode")
                Else
                    tnArray(i) = New TreeNode(dir.Name, 0, 0)
                    tnArray(i).Tag = dir.FullName
                    tnArray(i).Nodes.Add("Dummy<>DDMTreeNode")
                End If
                i += 1
            Next
            ReDim Preserve tnArray(i - 1)
            tn.Nodes.AddRange(tnArray)
            Return
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "BuildTree"
    ''' <summary>
    ''' Rebuilds every root from the index file in dbfPath and then adds the General folder if it
    ''' exists. Each record is read as 50 chars of last name, one char, an unsigned 32-bit number,
    ''' 50 chars of first name and 22 more chars. With the reader's default UTF-8 decoding and
    ''' single-byte text, that is 127 bytes per record.
    ''' </summary>
    Sub BuildTree(datapath As String, dbfPath As String)
        BeginUpdate()
        SuspendLayout()
        Nodes.Clear()
        ddmPath = datapath
        ' For example "D:\DT#\" loses the "\" and then the "#", giving "D:\DT". Without the "#"
        ' the path is kept unchanged, trailing separator included.
        If ddmPath.Contains("#") Then
            ddmPath = ddmPath.TrimEnd("\")
            ddmPath = ddmPath.TrimEnd("#")
        End If
        ' TAXYEAR.Substring(2) is "14", so a dbfPath of C:\TAX gives C:\TAX\name14.ndx.
        Dim ddmNDXPath = Path.Combine(dbfPath, "name" & DDM.TAXYEAR.Substring(2) & ".ndx")
        If My.Computer.FileSystem.FileExists(ddmNDXPath) Then
            Dim ddmNDX As FileStream = Nothing
            Dim clientNode As TreeNode
            Dim EncSSN As String
            Dim SSN As Long
            Dim clientLastName As String
            Dim clientFirstName As String
            Dim clientPath As String
            Dim junk As String = ""
            Dim buf As Char

            Dim sr As BinaryReader
            Try
                ' FileShare.ReadWrite lets other programs keep the index open for writing while it
                ' is read here.
                ddmNDX = New FileStream(ddmNDXPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                sr = New BinaryReader(ddmNDX)
                Dim tempEntry(49) As Char
                Dim tempfirst(49) As Char
                Dim blank(21) As Char
                ' Reads until the stream ends. The EndOfStreamException caught below is the normal
                ' way out, and it also drops a short last record.
                While True
                    tempEntry = sr.ReadChars(50)
                    clientLastName = New String(tempEntry)
                    buf = sr.ReadChar
                    SSN = sr.ReadUInt32
                    tempfirst = sr.ReadChars(50)
                    clientFirstName = New String(tempfirst)
                    blank = sr.ReadChars(22)
                    EncSSN = GWDownload.encryptSSN(SSN.ToString)
                    ' The number is padded to nine digits. Its last digit picks the bucket folder,
                    ' and the last four digits go into the display text. For example 12345 becomes
                    ' "000012345", giving the path ddmPath\5\<EncSSN>\documents and the text
                    ' "Lastname (2345)".
                    clientPath = Path.Combine(ddmPath, SSN.ToString("000000000").Last, EncSSN, "documents")
                    clientNode = New TreeNode(clientLastName.Trim & " (" & SSN.ToString("000000000").Substring(5) & ")")
                    clientNode.Tag = clientPath
                    ' Name holds the encrypted key so that selectTreeNodeFromSSN and Nodes.Find in
                    ' loadSingleClient can locate the client.
                    clientNode.Name = EncSSN
                    Nodes.Add(clientNode)
                    ' Filling the first level now makes the client show an expander only when its
                    ' documents folder has subfolders.
                    AddDirectories2(clientNode)
                End While
            Catch ex As EndOfStreamException
            Catch ex As Exception
                MsgBox("ERROR: " & ex.Message)
                MsgBox(junk)
            Finally
                If ddmNDX IsNot Nothing Then ddmNDX.Close()
            End Try
        Else
            MsgBox("The Tax software has not been setup yet.  Please go into the tax software and choose, Tools>Repair Index Files.  Choose Repair All, and then Replace Current Index.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Setup Error")
            ' Closing DDM does not stop this method: the General folder part below still runs.
            DDM.Close()
        End If
        'Buid General
        Sorted = False
        Dim generalPathName As String = ddmPath
        ' This swaps the "DT\" segment whatever its case, so C:\APP\DT\ becomes
        ' C:\APP\DDM\GENERAL.
        generalPathName = System.Text.RegularExpressions.Regex.Replace(generalPathName, "DT" & Path.DirectorySeparatorChar, "DDM" & Path.DirectorySeparatorChar & "GENERAL", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If My.Computer.FileSystem.DirectoryExists(generalPathName) Then
            Dim generalNode As New TreeNode("General")
            generalNode.Tag = generalPathName
            ' The all-zero Name is what GetClientEncSSNFromNode returns for anything under
            ' General.
            generalNode.Name = "000000000"
            Nodes.Insert(0, generalNode)
            AddDirectories2(generalNode)
        End If

        ' Selecting the first root when nothing is selected keeps later calls that read
        ' SelectedNode from meeting Nothing.
        If IsNothing(SelectedNode) AndAlso Nodes.Count > 0 Then SelectedNode = Nodes.Item(0)

        ResumeLayout()
        EndUpdate()
    End Sub
#End Region

#Region "Search Routines"
    ''' <summary>
    ''' Runs on the worker thread as a breadth-first search. The first pass matches root display
    ''' texts and puts every root folder into sFolders. The second pass treats sFolders as a queue:
    ''' jCount reads, iCount appends, and the loop stops at the first empty slot. The first match is
    ''' reported with progress 1 so the UI selects it; later matches go with 0. Cancellation is
    ''' checked between folders.
    ''' </summary>
    Private Sub backgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim searchItem As String = CType(e.Argument, String)

        Dim DI As New DirectoryInfo(ddmPath)
        Dim sFolders(1000) As String
        Dim iCount As Long = 0
        Dim jCount As Long = 0
        Dim firstFlag As Long = 0
        For Each node As TreeNode In Me.Nodes
            If BackgroundWorker1.CancellationPending Then
                e.Cancel = True
                Return
            End If

            ' InStr returns the 1-based position, or 0 when there is no match, and a non-zero
            ' value counts as True. The text comparison ignores case because both sides are
            ' upper-cased.
            If InStr(node.Text.ToUpper, searchItem.ToUpper) Then
                If firstFlag = 0 Then
                    BackgroundWorker1.ReportProgress(1, getPathFromNode(node))
                    firstFlag = 1
                Else
                    BackgroundWorker1.ReportProgress(0, getPathFromNode(node))
                End If
            End If
            ' The array grows before the write whenever iCount reaches the upper bound, so the
            ' last slot is never filled. That always leaves a Nothing after the last queued path,
            ' which is what ends the While loop below. For example, at iCount = 1000 the array
            ' grows to 2001 slots and the path goes into slot 1000.
            If iCount = UBound(sFolders) Then ReDim Preserve sFolders(UBound(sFolders) + 1000)
            sFolders(iCount) = getPathFromNode(node)
            iCount += 1
        Next
        While sFolders(jCount) IsNot Nothing
            Dim tmpDir As New IO.DirectoryInfo(sFolders(jCount))
            Try
                For Each dir As IO.DirectoryInfo In tmpDir.GetDirectories()
                    If BackgroundWorker1.CancellationPending Then
                        e.Cancel = True
                        Return
                    End If
                    If InStr(dir.Name.ToString.ToUpper, searchItem.ToUpper) Then
                        If firstFlag = 0 Then
                            BackgroundWorker1.ReportProgress(1, dir.FullName)
                            firstFlag = 1
                        Else
                            BackgroundWorker1.ReportProgress(0, dir.FullName)
                        End If
                    End If
                    If iCount = UBound(sFolders) Then ReDim Preserve sFolders(UBound(sFolders) + 1000)
                    sFolders(iCount) = dir.FullName
                    iCount += 1
                Next
            Catch
            End Try
            jCount += 1
        End While
    End Sub
    ''' <summary>
    ''' Runs on the UI thread for each match, growing foundFolders by one. Only the first match
    ''' (progress 1) moves the selection; later ones wait for Search to step to them.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ReDim Preserve foundFolders(UBound(foundFolders) + 1)
        foundFolders(UBound(foundFolders)) = e.UserState.ToString
        If e.ProgressPercentage = 1 Then
            selectTreeNodeFromFullPath(e.UserState.ToString)
            Me.Focus()
        End If
    End Sub
    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' A folder that cannot be read ends the search, and its error is shown.
        If e.Error IsNot Nothing Then
            MsgBox("Search Failed: " & e.Error.Message, MsgBoxStyle.Critical, "Search")
            Exit Sub
        End If
        ' The "Finished Searching" message only appears when nothing was found and the search was
        ' not cancelled. A search cancelled by a newer one ends silently.
        If UBound(foundFolders) = -1 And e.Cancelled = False Then
            MsgBox("Finished Searching.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Search")
            DDM.TextBox1.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Index in foundFolders of the result now shown. It is 0 after a new search because
    ''' ProgressChanged has already selected the first match.
    ''' </summary>
    Private count As Long
    Private searchString As String
    ''' <summary>
    ''' A new search text cancels any running worker, clears the results and starts over. The same
    ''' text instead steps to the next stored result. For example, with three results (upper bound
    ''' 2), calls move count from 0 to 1 to 2, and the next call reports "still searching" or
    ''' "finished". count is not reset after that, so further calls repeat the message.
    ''' </summary>
    Public Sub Search(searchString As String)
        Dim dir As New IO.DirectoryInfo(ddmPath)
        If searchString <> Me.searchString Then
            ' DoEvents lets the worker's completion event run on this thread; IsBusy only turns
            ' false after that, so without it this loop would not end.
            While BackgroundWorker1.IsBusy
                BackgroundWorker1.CancelAsync()
                System.Threading.Thread.Sleep(0)
                Application.DoEvents()
            End While
            count = 0
            ReDim foundFolders(-1)
            Me.searchString = searchString
            BackgroundWorker1.RunWorkerAsync(searchString)
        Else
            If UBound(foundFolders) = -1 Then Exit Sub
            If count <> foundFolders.GetUpperBound(0) Then
                count += 1
                selectTreeNodeFromFullPath(foundFolders(count))
                Me.Focus()
            Else
                If BackgroundWorker1.IsBusy Then
                    MsgBox("Still searching for: " & Me.searchString & ".  No more found yet.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Search")
                Else
                    MsgBox("Finished Searching", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Search")
                    DDM.TextBox1.Clear()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Swaps the first root folder found anywhere in path for that root's display text. For example
    ''' "C:\D\5\X\documents\Tax" with a root Tag of "C:\D\5\X\documents" and text "Smith (2345)"
    ''' gives "Smith (2345)\TAX". The rest of the result comes out upper-cased. Returns "" when no
    ''' root matches.
    ''' </summary>
    Public Function returnTreePathFromFullPath(path As String) As String
        For Each tn As TreeNode In Me.Nodes
            If InStr(path.ToUpper, tn.Tag.ToUpper) Then
                Return path.ToUpper.Replace(tn.Tag.toUpper, tn.Text)
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Compares only the root nodes' Names, ignoring case, and selects and opens the first match.
    ''' When nothing matches the selection is left as it was.
    ''' </summary>
    Public Sub selectTreeNodeFromSSN(ssn As String, encrypt As Boolean)
        Dim encSSN As String = ""
        If encrypt Then
            encSSN = GWDownload.encryptSSN(ssn)
        Else
            encSSN = ssn
        End If

        Dim nc As TreeNodeCollection = Nodes
        BeginUpdate()
        For Each tn As TreeNode In nc
            If tn.Name.ToUpper = encSSN.ToUpper Then
                SelectedNode = tn
                tn.Expand()
                Exit For
            End If
        Next
        EndUpdate()
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Takes a path of node texts, as FullPath gives it, and walks down one level per segment. At
    ''' each level it picks the child whose text equals the segment at index Level, and opens it,
    ''' which loads the children the next round searches. It stops at a leaf, when no child matches
    ''' (nc stays equal to tempC), or on reaching a level equal to the segment count. For example
    ''' "Smith (2345)\TAX\2014" has 3 segments, and the walk ends with 2014 selected.
    ''' </summary>
    Public Sub selectTreeNodeFromTreePath(nodePath As String)

        nodePath = nodePath.ToUpper.Replace(DDM.dataPath.ToUpper, "")
        Dim PathArray() As String = nodePath.Split("\")
        Dim nc As TreeNodeCollection
        nc = Nodes
        Dim iCount As Long = 0
        Dim jCount As Long = PathArray.Length
        Dim tempC As TreeNodeCollection = Nothing
        BeginUpdate()
        While nc.Count <> 0 And Not nc.Equals(tempC)
            tempC = nc
            For Each tn As TreeNode In nc
                If tn.Level = PathArray.Length Then
                    GoTo foundNode
                End If
                If tn.Text.ToUpper = PathArray(tn.Level).ToUpper Then
                    SelectedNode = tn
                    tn.EnsureVisible()
                    tn.Expand()
                    nc = tn.Nodes
                    Exit For
                End If
            Next
        End While
foundNode:
        EndUpdate()
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Picks each root whose Tag is a case-sensitive prefix of nodePath and then walks down the
    ''' rest of the path. Removing the Tag leaves a leading separator, so for a rest of "\TAX\2014"
    ''' the split gives {"", "TAX", "2014"}. The empty first entry lines up index 1 with the root's
    ''' children at level 1. The outer loop does not stop after a match, so the last matching root
    ''' decides the final selection.
    ''' </summary>
    Public Sub selectTreeNodeFromFullPath(nodePath As String)

        For Each tn As TreeNode In Nodes
            If nodePath.StartsWith(tn.Tag.ToString) Then
                SelectedNode = tn
                tn.EnsureVisible()
                tn.Expand()
                If tn.Tag.ToString.ToUpper = nodePath.ToUpper() Then
                    Exit Sub
                End If
                Dim PathArray() As String = nodePath.Replace(tn.Tag.ToString, "").Split(Path.DirectorySeparatorChar)
                Dim nc As TreeNodeCollection
                nc = tn.Nodes
                Dim iCount As Long = 0
                Dim jCount As Long = PathArray.Length
                Dim tempC As TreeNodeCollection
                BeginUpdate()
                While nc.Count <> 0 And Not nc.Equals(tempC)
                    tempC = nc
                    For Each tn2 As TreeNode In nc
                        If tn2.Level = PathArray.Length Then
                            GoTo foundNode
                        End If
                        If tn2.Text.ToUpper = PathArray(tn2.Level).ToUpper Then
                            SelectedNode = tn2
                            tn2.EnsureVisible()
                            tn2.Expand()
                            nc = tn2.Nodes
                            Exit For
                        End If
                    Next
                End While
foundNode:
                EndUpdate()
                Me.Focus()
            End If
        Next
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Node paths are kept in Tag. A node without a Tag, such as a placeholder, makes ToString
    ''' throw.
    ''' </summary>
    Public Function getPathFromNode(ByVal tn As TreeNode) As String
        Return tn.Tag.ToString
    End Function
#End Region

#Region "dragDrop"
    ''' <summary>
    ''' Handles three kinds of drop on the node under the cursor. A dragged tree node moves its
    ''' folder on disk. A list view drag moves the files selected in DDM.DdmListView1, using the
    ''' full path in sub-item 5. Files from outside are moved or copied, or with the right button a
    ''' menu is shown to choose. It then removes the highlight and refreshes the file list for the
    ''' selected node.
    ''' </summary>
    Private Sub DDMTree_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim TargetTreeView As TreeView = DirectCast(sender, TreeView)
        Dim TargetPoint As Point = New Point(e.X, e.Y)
        Dim ClientPoint As Point = TargetTreeView.PointToClient(TargetPoint)
        Dim TargetNode As TreeNode = CType(sender, TreeView).GetNodeAt(ClientPoint)
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim sourceNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            ' Root nodes (level 0) are client folders and cannot be moved; only their subfolders
            ' can.
            If sourceNode.Level > 0 Then
                Try
                    My.Computer.FileSystem.MoveDirectory(getPathFromNode(sourceNode), Path.Combine(getPathFromNode(TargetNode), sourceNode.Text))
                Catch ex As Exception
                    MsgBox("An error occured trying to move " & sourceNode.Text & " to " & TargetNode.Text & ".  " & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Drag and Drop Error")
                    Exit Sub
                End Try

                ' The Tag is updated before cloning so the copy placed under the target points at
                ' the new folder. The original node is then removed.
                sourceNode.Tag = Path.Combine(getPathFromNode(TargetNode), sourceNode.Text)
                TargetNode.Nodes.Add(sourceNode.Clone)
                TargetNode.Expand()
                sourceNode.Remove()

            Else
                MsgBox("Cannot drag/drop Client Folders.  ", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Drag and Drop")
            End If
        ElseIf e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", False) Then
            ' Acts on the list view's current selection, not on the dragged data, and moves each
            ' file into the target folder. A failed file is reported and the loop goes on.
            For Each lvi As ListViewItem In DDM.DdmListView1.SelectedItems
                Try
                    My.Computer.FileSystem.MoveFile(lvi.SubItems(5).Text, Path.Combine(getPathFromNode(TargetNode), System.IO.Path.GetFileName(lvi.SubItems(5).Text)))
                Catch ex As Exception
                    MsgBox("An error occured trying to move " & lvi.Text & " to " & TargetNode.Text & ".  " & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Drag and Drop Error")
                End Try
            Next
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim d As DataObject = New DataObject(DataFormats.FileDrop, e.Data.GetData(DataFormats.FileDrop))
            If rightButton Then
                ' Mono's GetFileDropList casts the FileDrop String() to a StringCollection and throws: it is read as set.
                Dim droppedFiles As New Specialized.StringCollection
                droppedFiles.AddRange(d.GetData(DataFormats.FileDrop))
                ' The files and the target wait in the menu until one of the item handlers or its
                ' Closed event uses or clears them.
                DragDropContext1.files = droppedFiles
                DragDropContext1.destinationNode = TargetNode
                DragDropContext1.Show(e.X, e.Y)
                Exit Sub
            Else
                For Each item As String In d.GetData(DataFormats.FileDrop)
                    Try
                        ' The effect chosen in DragEnter decides between a move and a copy.
                        If e.Effect = DragDropEffects.Move Then
                            My.Computer.FileSystem.MoveFile(item, Path.Combine(getPathFromNode(TargetNode), System.IO.Path.GetFileName(item)))
                        Else
                            My.Computer.FileSystem.CopyFile(item, Path.Combine(getPathFromNode(TargetNode), System.IO.Path.GetFileName(item)))
                        End If
                    Catch ex As Exception
                        MsgBox("An error occured trying to copy " & item & " to " & TargetNode.Text & ".  " & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Drag and Drop Error")
                    End Try
                Next
            End If
        End If
        ' This undoes the drag highlight: a root takes the colors of the next visible node, and a
        ' child takes its parent's. The last root has no next node and takes the tree's own.
        If IsNothing(TargetNode.Parent) Then
            TargetNode.BackColor = If(TargetNode.NextVisibleNode Is Nothing, BackColor, TargetNode.NextVisibleNode.BackColor)
            TargetNode.ForeColor = If(TargetNode.NextVisibleNode Is Nothing, ForeColor, TargetNode.NextVisibleNode.ForeColor)
        Else
            TargetNode.BackColor = TargetNode.Parent.BackColor
            TargetNode.ForeColor = TargetNode.Parent.ForeColor
        End If
        lastNode = Nothing
        rightButton = False
        DDM.DdmListView1.ShowFiles(getPathFromNode(SelectedNode))
    End Sub

    ''' <summary>
    ''' Drag effects are only set while DDM.TSB_Drag_On is visible; otherwise the effect stays None
    ''' and no drop happens. Bit 2 of KeyState is the right mouse button, which marks the drag for
    ''' the menu.
    ''' </summary>
    Private Sub DDMTree_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If DDM.TSB_Drag_On.Visible Then
            If e.KeyState And 2 Then
                rightButton = True
                e.Effect = DragDropEffects.All
            Else
                ' The list view's moveFlag chooses Move for drags it started; other drags allow
                ' every effect.
                If DDM.DdmListView1.moveFlag Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.All
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the last highlighted node its parent's colors back, or the tree's colors for a root.
    ''' lastNode itself stays set.
    ''' </summary>
    Private Sub DDMTree_DragLeave(sender As Object, e As System.EventArgs) Handles Me.DragLeave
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

    ''' <summary>
    ''' Moves the highlight to the node under the cursor. When it changes, the old node takes the
    ''' new node's current colors before the new node is painted, so the old one gets back normal
    ''' colors.
    ''' </summary>
    Private Sub DDMTree_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        If DDM.TSB_Drag_On.Visible Then
            Dim TargetTreeView As TreeView = DirectCast(sender, TreeView)
            Dim TargetPoint As New Point(e.X, e.Y)
            Dim ClientPoint As Point = TargetTreeView.PointToClient(TargetPoint)
            Dim TargetNode As TreeNode = CType(sender, TreeView).GetNodeAt(ClientPoint)
            If IsNothing(TargetNode) Then Exit Sub
            If IsNothing(lastNode) Then

                TargetNode.BackColor = SystemColors.Highlight
                TargetNode.ForeColor = SystemColors.HighlightText
                lastNode = TargetNode
            Else
                If Not TargetNode.Equals(lastNode) Then
                    lastNode.BackColor = TargetNode.BackColor
                    lastNode.ForeColor = TargetNode.ForeColor
                    TargetNode.BackColor = SystemColors.Highlight
                    TargetNode.ForeColor = SystemColors.HighlightText
                    lastNode = TargetNode
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a move-only drag with the node itself as the data. DragDrop recognizes it by the
    ''' TreeNode format.
    ''' </summary>
    Private Sub DDMTree_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        If DDM.TSB_Drag_On.Visible Then Me.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Dismisses a right-button drop: removes the highlight and drops the stored file list.
    ''' </summary>
    Private Sub CancelDragItem_Click(sender As Object, e As System.EventArgs) Handles CancelDragMenuItem.Click
        Dim TargetNode As TreeNode = DragDropContext1.destinationNode
        TargetNode.BackColor = If(TargetNode.Parent Is Nothing, BackColor, TargetNode.Parent.BackColor) ' a client's root has no parent
        TargetNode.ForeColor = If(TargetNode.Parent Is Nothing, ForeColor, TargetNode.Parent.ForeColor)
        DragDropContext1.files = Nothing
        rightButton = False
    End Sub
    ''' <summary>
    ''' Moves each stored file into the destination folder, reporting failures one by one, then
    ''' clears the menu state and refreshes the file list.
    ''' </summary>
    Private Sub MoveDragItem_Click(sender As Object, e As System.EventArgs) Handles MoveDragMenuItem.Click
        Dim TargetNode As TreeNode = DragDropContext1.destinationNode
        For Each droppedFile As String In DragDropContext1.files
            Try
                My.Computer.FileSystem.MoveFile(droppedFile, Path.Combine(getPathFromNode(DragDropContext1.destinationNode), System.IO.Path.GetFileName(droppedFile)))
            Catch ex As Exception
                MsgBox("An error occured trying to copy " & droppedFile & " to " & DDM.DdmTree1.SelectedNode.Text & ".  " & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Drag and Drop Error")
            End Try
        Next
        TargetNode.BackColor = If(TargetNode.Parent Is Nothing, BackColor, TargetNode.Parent.BackColor) ' a client's root has no parent
        TargetNode.ForeColor = If(TargetNode.Parent Is Nothing, ForeColor, TargetNode.Parent.ForeColor)
        DragDropContext1.files = Nothing
        rightButton = False
        DDM.DdmListView1.ShowFiles(getPathFromNode(SelectedNode))
    End Sub

    ''' <summary>
    ''' Same as MoveDragItem_Click but copies the files, leaving the originals where they were.
    ''' </summary>
    Private Sub CopyDragItem_Click(sender As Object, e As System.EventArgs) Handles CopyDragMenuItem.Click
        Dim TargetNode As TreeNode = DragDropContext1.destinationNode
        For Each droppedFile As String In DragDropContext1.files
            Try
                My.Computer.FileSystem.CopyFile(droppedFile, Path.Combine(getPathFromNode(DragDropContext1.destinationNode), System.IO.Path.GetFileName(droppedFile)))
            Catch ex As Exception
                MsgBox("An error occured trying to copy " & droppedFile & " to " & DDM.DdmTree1.SelectedNode.Text & ".  " & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Drag and Drop Error")
            End Try
        Next
        TargetNode.BackColor = If(TargetNode.Parent Is Nothing, BackColor, TargetNode.Parent.BackColor) ' a client's root has no parent
        TargetNode.ForeColor = If(TargetNode.Parent Is Nothing, ForeColor, TargetNode.Parent.ForeColor)
        DragDropContext1.files = Nothing
        rightButton = False
        DDM.DdmListView1.ShowFiles(getPathFromNode(SelectedNode))
    End Sub

    Private Sub DDMTree_QueryContinueDrag(sender As Object, e As System.Windows.Forms.QueryContinueDragEventArgs) Handles Me.QueryContinueDrag
        ' A drop the target took no effect for (dragging off) comes as Cancel, and stays one.
        If e.Action <> DragAction.Cancel Then e.Action = DragAction.Drop
        ' In Visual Basic &HFFFFFFFF is the Integer -1, so this test is true while any mouse
        ' button or modifier key is still down. The drop happens only once everything is released.
        ' Mono's KeyState holds no mouse buttons, so a button still down is asked for.
        If (e.KeyState And &HFFFFFFFF) <> 0 Or Control.MouseButtons <> Windows.Forms.MouseButtons.None Then
            e.Action = DragAction.Continue
        ElseIf (e.KeyState And &H2) Then
            e.Action = DragAction.Continue
        End If
    End Sub

    ''' <summary>
    ''' Closing the menu any way other than clicking an item, such as Escape or a click elsewhere,
    ''' cleans up here. Clicked items do their own cleanup.
    ''' </summary>
    Private Sub DragDropContext1_Closed(sender As Object, e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles DragDropContext1.Closed
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            Dim destinationNode As TreeNode = DragDropContext1.destinationNode
            destinationNode.BackColor = If(destinationNode.Parent Is Nothing, BackColor, destinationNode.Parent.BackColor)
            destinationNode.ForeColor = If(destinationNode.Parent Is Nothing, ForeColor, destinationNode.Parent.ForeColor)
            DragDropContext1.files = Nothing
            rightButton = False
        End If
    End Sub
#End Region

#Region "Delete Key"
    ''' <summary>
    ''' The Delete key runs DDM's delete menu item, so it behaves exactly like that command.
    ''' </summary>
    Private Sub DDMTree_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Delete
                DDM.DeleteToolStripMenuItem1.PerformClick()
        End Select
    End Sub
#End Region

#Region "nodePath"
    ''' <summary>
    ''' Returns the first segment of the selected node's FullPath, which is the root's display text.
    ''' For example "Smith (2345)\TAX" gives "Smith (2345)". It throws if nothing is selected.
    ''' </summary>
    Public Function selectedClientFolder() As String
        Dim tPath As String = SelectedNode.FullPath
        Dim tArray() As String = Split(tPath, "\")
        selectedClientFolder = tArray(0)
    End Function

    ''' <summary>
    ''' Returns the display text of the first root whose folder appears anywhere in path, ignoring
    ''' case, or the text "Name not found".
    ''' </summary>
    Public Function GetClientFolderFromPath(path As String) As String
        For Each tn As TreeNode In Me.Nodes
            If path.ToUpper.Contains(tn.Tag.ToString.ToUpper) Then
                Return tn.Text
            End If
        Next
        Return "Name not found"
    End Function
    ''' <summary>
    ''' Climbs to the root and returns its folder. A root returns its own Tag.
    ''' </summary>
    Public Function GetClientFoldersPathFromNode(tn As TreeNode) As String
        If IsNothing(tn.Parent) Then
            Return tn.Tag
        Else
            Dim tempNode As TreeNode
            While Not IsNothing(tn.Parent)
                tempNode = tn.Parent
                tn = tempNode
            End While
            Return tempNode.Tag
        End If
    End Function

    ''' <summary>
    ''' Climbs to the root and returns its Name: the encrypted key for a client, or "000000000"
    ''' under General.
    ''' </summary>
    Public Function GetClientEncSSNFromNode(tn As TreeNode) As String
        If IsNothing(tn.Parent) Then
            Return tn.Name
        Else
            Dim tempNode As TreeNode
            While Not IsNothing(tn.Parent)
                tempNode = tn.Parent
                tn = tempNode
            End While
            Return tempNode.Name
        End If
    End Function

#End Region

#End Region

#Region "Show Hide Command"
    ''' <summary>
    ''' Show rebuilds every root and then reselects the node that was selected, by its FullPath.
    ''' Hide keeps only the root of the selected node.
    ''' </summary>
    Sub ShowHide(Show As Boolean)
        If Show Then
            Dim str As String = SelectedNode.FullPath
            BuildTree(DDM.dataPath, DDM.dbfPath)
            selectTreeNodeFromTreePath(str)
        Else
            Dim tn As TreeNode = SelectedNode
            While Not IsNothing(tn.Parent)
                tn = tn.Parent
            End While

            ' The array has one slot for each root other than the kept one, and it is filled in
            ' ascending index order.
            Dim arrayOfIndexes(Me.Nodes.Count - 2) As Integer
            Dim i As Integer = 0
            For Each node As TreeNode In Nodes
                If Not tn.Equals(node) Then
                    arrayOfIndexes(i) = node.Index
                    i += 1
                End If
            Next

            BeginUpdate()
            ' Removing from the highest index down keeps the indexes still waiting valid. For
            ' example, with four roots and the kept root at 1, the array {0, 2, 3} is removed as
            ' 3, 2, 0.
            For Each val As Integer In arrayOfIndexes.Reverse
                Nodes.RemoveAt(val)
            Next
            EndUpdate()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Adds one client root without reading the index. If a root with that encrypted key already
    ''' exists it is only selected. Otherwise the node is added only if its documents folder exists.
    ''' IDNum needs at least nine characters: "123456789" gives bucket "9" and the text "Name
    ''' (6789)".
    ''' </summary>
    Sub loadSingleClient(IDNum As String, folderName As String)
        ' This also resets ddmPath, which the search then uses as its root.
        ddmPath = DDM.dataPath
        Dim clientPath As String
        If ddmPath.Contains("#") Then
            ddmPath = ddmPath.TrimEnd("\")
            ddmPath = ddmPath.TrimEnd("#")
        End If
        Dim EncSSN As String = GWDownload.encryptSSN(IDNum.ToString)
        ' Passing False to Find limits the search to root nodes, where the client keys are.
        Dim tnc As TreeNode() = Nodes.Find(EncSSN, False)
        If tnc.Count > 0 Then SelectedNode = tnc(0) : Exit Sub

        clientPath = Path.Combine(ddmPath, IDNum.ToString.Last, EncSSN, "documents")

        Dim clientNode As New TreeNode(folderName.Trim & " (" & IDNum.Substring(5, 4) & ")")
        If My.Computer.FileSystem.DirectoryExists(clientPath) Then
            clientNode.Tag = clientPath
            clientNode.Name = EncSSN
            Me.Nodes.Add(clientNode)
            AddDirectories2(clientNode)
            SelectedNode = clientNode
        Else
            MsgBox("There is no documents folder for " & clientNode.Text & ".  Path should be: " & clientPath & ".", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "IDM Error")
        End If
    End Sub

    ''' <summary>
    ''' Before a node is selected, its folder and the two folders above it are created if missing.
    ''' For a Tag of "D:\DT\5\K\documents" these are "D:\DT\5", "D:\DT\5\K" and the Tag itself,
    ''' created outermost first.
    ''' </summary>
    Private Sub DDMTree_BeforeSelect(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeSelect
        If Not My.Computer.FileSystem.DirectoryExists(e.Node.Tag) Then
            Dim offset As Long = e.Node.Tag.LastIndexOf(Path.DirectorySeparatorChar)
            Dim fullPath As String = e.Node.Tag.Substring(0, offset)
            offset = fullPath.LastIndexOf(Path.DirectorySeparatorChar)
            Dim fileNamePath As String = fullPath.Substring(0, offset)
            Try
                If Not My.Computer.FileSystem.DirectoryExists(fileNamePath) Then
                    My.Computer.FileSystem.CreateDirectory(fileNamePath)
                End If
                If Not My.Computer.FileSystem.DirectoryExists(fullPath) Then
                    My.Computer.FileSystem.CreateDirectory(fullPath)
                End If
                If Not My.Computer.FileSystem.DirectoryExists(e.Node.Tag) Then My.Computer.FileSystem.CreateDirectory(e.Node.Tag)
            Catch ex As Exception
                MsgBox("Path for " & e.Node.Text & " is invalid." & vbCrLf & vbCrLf & "Mising Path: " + e.Node.Tag, MsgBoxStyle.Critical, "Path Not Found")
                ' If a folder cannot be created the selection is cancelled. When nothing is
                ' selected yet, the next sibling is tried, which runs this check again for that
                ' node.
                e.Cancel = True
                If IsNothing(SelectedNode) Then SelectedNode = e.Node.NextNode
            End Try

        End If
    End Sub

End Class
