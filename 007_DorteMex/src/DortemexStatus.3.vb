' Handles one client's job in the status form: choosing the client, adding PDFs or scans, picking
' options and marking the job ready, with SaveTheJob called after most edits when saveNow is set.
' The edited flag tracks unsaved changes, and the client-selection handler uses it with
' previousCMBSelection and handleChange to undo a switch the user declines. The job list is read
' from GW.CFG in dbfPath, one job per line with fields separated by "><". RebuildGWFile rewrites
' that file from the web service's job status reply and then calls LoadListView to redisplay it.
Imports System.IO
Imports Ionic.Zip

Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Item selected when the client combo gained focus; the selection handler puts it back when
    ''' the user refuses to lose unsaved edits.
    ''' </summary>
    Private previousCMBSelection As Object

    ''' <summary>
    ''' Keeps one row per client, keyed by encSSN in the item Name: an existing row is replaced at
    ''' its old position, otherwise the new row goes at the end. Subitems after the text are name,
    ''' ready flag, type name, created date, user name, type ID and job file path.
    ''' </summary>
    Private Sub AddJobtoListview(ByVal savedJob As GWJobToSend)
        Dim jobSSLVItem As ListViewItem
        Dim lvIndex As Long = 0
        Dim jobTypeName As String = ""
        Dim typeID = ""
        Dim gwJob As GWJobToSend = savedJob
        Dim jobLVItem As New ListViewItem

        ' Find with searchAllSubItems False matches the item Name only, which is the encSSN set
        ' below, so it finds the row an earlier call added for this client.
        If SavedJobsLVW.Items.Find(gwJob.encSSN, False).Count > 0 Then
            jobSSLVItem = SavedJobsLVW.Items.Find(gwJob.encSSN, False)(0)
            lvIndex = jobSSLVItem.Index
            SavedJobsLVW.Items.Remove(jobSSLVItem)
        End If
        jobLVItem.SubItems.Add(getNameFromSSN(gwJob.encSSN))
        jobLVItem.Name = gwJob.encSSN
        jobLVItem.SubItems.Add(gwJob.readyToSend.ToString)
        ' A jobType outside 0 to 4 matches no case and leaves both the type name and type ID as
        ' empty strings; for example "3" gives POPULATE_TRADES with ID "3".
        Select Case Val(gwJob.jobType)
            Case 0
                jobTypeName = "ORGANIZE"
                typeID = "1"
            Case 1
                jobTypeName = "ORGANIZE_TRADES"
                typeID = "2"
            Case 2
                jobTypeName = "POPULATE"
                typeID = "2"
            Case 3
                jobTypeName = "POPULATE_TRADES"
                typeID = "3"
            Case 4
                jobTypeName = "ORGANIZE_LITE"
                typeID = "0"
        End Select

        jobLVItem.SubItems.Add(jobTypeName)
        jobLVItem.SubItems.Add(gwJob.createdDate)
        jobLVItem.SubItems.Add(gwJob.userName)
        jobLVItem.SubItems.Add(typeID)
        ' The last subitem is the job file under dbfPath\DorteMex.
        jobLVItem.SubItems.Add(Path.Combine(dbfPath, "DorteMex", gwJob.toFilename()))

        If Not gwJob.readyToSend Then
            jobLVItem.StateImageIndex = 2
        End If
        ' jobSSLVItem is set only when an old row was found and removed, so Insert at lvIndex puts
        ' the new row where the old one was.
        If Not IsNothing(jobSSLVItem) Then
            SavedJobsLVW.Items.Insert(lvIndex, jobLVItem)
        Else
            SavedJobsLVW.Items.Add(jobLVItem)
        End If
    End Sub
    ''' <summary>
    ''' Reads a display name from a job path in one of two layouts: a CLIENTS folder path, which
    ''' holds the name itself, or a path ending in the DOCUMENTS\DORTEMEX folder, where the encoded
    ''' SSN is looked up in the client combo. Any parse failure returns "No Name Found".
    ''' </summary>
    Public Function GetClientFolderFromPath(ByVal pPath As String) As String
        Dim retVal As String
        Dim cs As String = "CLIENTS\"
        Dim clientName As String
        Dim encSSN As String
        ' The path is read with Windows separators, whichever the system's are.
        pPath = pPath.Replace(Path.DirectorySeparatorChar, "\"c)
        If Not pPath.ToUpper.Contains(cs) Then

            Try
                ' Everything from "\DOCUMENTS\DORTEMEX" on is cut, so the last folder left is the
                ' encoded SSN: "D:\DATA\5\ABC\DOCUMENTS\DORTEMEX" gives "ABC". If the marker is
                ' missing, IndexOf returns -1, Substring throws, and the catch returns "No Name
                ' Found".
                pPath = pPath.ToUpper.Substring(0, pPath.ToUpper.IndexOf("\DOCUMENTS\DORTEMEX"))
                encSSN = pPath.Substring(pPath.LastIndexOf("\") + 1)
                clientName = getNameFromSSN(encSSN)
                ' A client missing from the combo is still labelled, using the decrypted number
                ' instead of a name.
                If clientName = "No Name Found" Then
                    clientName = "No Name For " + GWDownload.decryptSSN(encSSN)
                End If
            Catch ex As Exception
                retVal = "No Name Found"
                GoTo returnOutofGetClientFolderFromPath
            End Try
        Else
            Try
                ' Skips "CLIENTS\" plus two characters, the one-letter folder and its separator,
                ' then keeps text up to the next backslash: "X:\CLIENTS\S\SMITH JOHN\TAX\..."
                ' gives "SMITH JOHN", the layout RebuildGWFile builds for external clients. With
                ' no later backslash IndexOf gives -1 and Substring throws into the catch.
                pPath = pPath.Substring(pPath.ToUpper.LastIndexOf(cs) + cs.Length + 2)
                pPath = pPath.Substring(0, pPath.IndexOf("\"))
                clientName = pPath
            Catch ex As Exception
                retVal = "No Name Found"
                GoTo returnOutofGetClientFolderFromPath
            End Try
        End If
        If Not IsNothing(clientName) Then
            retVal = clientName
        Else
            retVal = "No Name Found"
        End If
returnOutofGetClientFolderFromPath:
        Return retVal
    End Function
    ''' <summary>
    ''' Returns "" when no combo item has this encSSN; RebuildGWFile uses that to build a path
    ''' itself. When intOrExt is set, a missing external path is looked up once and stored on the
    ''' item, so later calls reuse it.
    ''' </summary>
    Public Function getPathFromSSN(ByVal encSSN As String) As String
        For Each WhichClientCMBItem As WhichClientCMBItem In WhichClientCMB.Items
            If WhichClientCMBItem.encSSN = encSSN Then
                If IsNothing(WhichClientCMBItem.Path) And intOrExt Then
                    WhichClientCMBItem.Path = GetExternalPath(WhichClientCMBItem.encSSN)
                End If
                Return WhichClientCMBItem.Path
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' "No Name Found" is the not-found value GetClientFolderFromPath compares against.
    ''' </summary>
    Private Function getNameFromSSN(ByVal encSSN As String) As String
        For Each WhichClientCMBItem As WhichClientCMBItem In WhichClientCMB.Items
            If WhichClientCMBItem.encSSN = encSSN Then
                Return WhichClientCMBItem.Text
            End If
        Next
        Return "No Name Found"
    End Function
    ''' <summary>
    ''' Setting handleChange False makes one run of this handler do nothing but reset the flag at
    ''' its end. Restoring the old selection raises this event again inside the call, and that
    ''' nested run is the one skipped.
    ''' </summary>
    Private Sub WhichClientCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WhichClientCMB.SelectedIndexChanged
        Dim selClientCMBI As WhichClientCMBItem
        If handleChange Then
            If edited And Not IsNothing(previousCMBSelection) Then
                Dim msgBRes As MsgBoxResult = MsgBox("Changes have not been saved/submitted.  Do you wish to continue?  (Changes will be lost.)", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Change Client")
                If msgBRes = MsgBoxResult.No Then
                    handleChange = False
                    WhichClientCMB.SelectedItem = previousCMBSelection
                    Exit Sub
                End If
            End If
            selClientCMBI = WhichClientCMB.SelectedItem
            ' Same one-time lookup of the external path as in getPathFromSSN.
            If IsNothing(selClientCMBI.Path) And DortemexStatus.intOrExt Then
                selClientCMBI.Path = GetExternalPath(selClientCMBI.encSSN)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(selClientCMBI.Path) Then
                ' Only a missing path with a DT folder in it is created, grandparent first, then
                ' parent, then the folder: for "C:\A\DT\B\C" it creates "C:\A\DT", "C:\A\DT\B",
                ' then the full path. Any other missing path drops the client from the combo.
                If selClientCMBI.Path.ToUpper.Contains(Path.DirectorySeparatorChar & "DT" & Path.DirectorySeparatorChar) Then
                    Dim last As Long = selClientCMBI.Path.LastIndexOf(Path.DirectorySeparatorChar)
                    Dim tempStrng As String = selClientCMBI.Path.Substring(0, last)
                    last = tempStrng.LastIndexOf(Path.DirectorySeparatorChar)
                    Dim tempStrng2 As String = tempStrng.Substring(0, last)
                    Try
                        If Not My.Computer.FileSystem.DirectoryExists(tempStrng2) Then
                            My.Computer.FileSystem.CreateDirectory(tempStrng2)
                        End If
                        If Not My.Computer.FileSystem.DirectoryExists(tempStrng) Then
                            My.Computer.FileSystem.CreateDirectory(tempStrng)
                        End If
                        If Not My.Computer.FileSystem.DirectoryExists(selClientCMBI.Path) Then
                            My.Computer.FileSystem.CreateDirectory(selClientCMBI.Path)
                        End If
                    Catch ex As Exception
                        MsgBox("Unable to create the path for " + selClientCMBI.Text + "." + vbCrLf + vbCrLf + "Path = " + selClientCMBI.Path + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Client Not Found")
                    End Try
                Else
                    MsgBox("The path for " + selClientCMBI.Text + " is not valid." + vbCrLf + vbCrLf + "Path = " + selClientCMBI.Path, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Client Not Found")
                    WhichClientCMB.Items.Remove(selClientCMBI)
                    ' Changing SelectedIndex can raise this handler again for the new item while
                    ' handleChange is True.
                    WhichClientCMB.SelectedIndex = 0
                End If
            End If
            ' Clearing edited after the load means a freshly loaded job does not prompt on the
            ' next client change.
            LoadSavedJob(WhichClientCMB.SelectedItem)
            edited = False
        End If
        handleChange = True
    End Sub

    Private Sub HelpLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        MsgBox("Populate add-on: allows you to import a client’s data into Belritec Software. See help text for a list of forms. Cost = 1 token." + vbCrLf + vbCrLf + "Trade add-on: allows you to gather a client’s data from consolidated Forms 1099 and 1099-B and to import that data into Belritec Software. (From Data Entry, click Import>DorteMex Trades).", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Job Options")
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim gwInstruct As New GWInstructions
        gwInstruct.Show()
    End Sub

    ''' <summary>
    ''' This handles Enter, so the item to restore is captured when the
    ''' combo gains focus.
    ''' </summary>
    Private Sub WhichClientCMB_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WhichClientCMB.Enter
        previousCMBSelection = WhichClientCMB.SelectedItem
    End Sub

    ''' <summary>
    ''' Tokens are 1 plus 1 for each of Populate and Trades, so both checked gives 3.
    ''' TradesCHK_CheckedChanged computes the same value, so either box gives the same total.
    ''' </summary>
    Private Sub PopulateCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopulateCHK.CheckedChanged
        If PopulateCHK.Checked Then
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
        If saveNow Then
            SaveTheJob(False)
        End If
        edited = True
    End Sub

    Private Sub TradesCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TradesCHK.CheckedChanged
        If TradesCHK.Checked Then
            If PopulateCHK.Checked Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If PopulateCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
        If saveNow Then
            SaveTheJob(False)
        End If
        edited = True
    End Sub

    ''' <summary>
    ''' Saves only when an address is entered; unlike the other option boxes it does not set edited.
    ''' </summary>
    Private Sub EmailCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailCHK.CheckedChanged
        If Not EmailTXT.Text = "" Then
            If saveNow Then
                SaveTheJob(False)
            End If
        End If
    End Sub

    Private Sub EmailTXT_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailTXT.Leave
        If EmailCHK.Checked And Not EmailTXT.Text.Trim = "" Then
            If saveNow Then
                SaveTheJob(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The job is saved with ready True; then all rows are redrawn so the saved job's new state
    ''' shows.
    ''' </summary>
    Private Sub ReadyBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadyBTN.Click
        If FilestosubmitLBX.Items.Count = 0 Then
            MsgBox("You must add at least one PDF to the job before marking it as Ready.", MsgBoxStyle.Critical, "No File To Send")
        Else
            Dim ready As Boolean = True
            If saveNow Then
                SaveTheJob(ready)
            End If
            SavedJobsLVW.RedrawItems(0, SavedJobsLVW.Items.Count - 1, True)
        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next makes any failing statement in this handler pass silently on to the
    ''' next one.
    ''' </summary>
    Private Sub AddFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFilesBTN.Click
        On Error Resume Next
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", MsgBoxStyle.Critical, "No client Selected")
        Else
            Dim selClientCMBI As WhichClientCMBItem = WhichClientCMB.SelectedItem
            AddFilesDLG.InitialDirectory = selClientCMBI.Path
            AddFilesDLG.ShowDialog()
            Dim fileToAdd As String
            For Each fileToAdd In AddFilesDLG.FileNames
                ' Files already listed and empty names are skipped without a message.
                If Not FilestosubmitLBX.Items.Contains(fileToAdd) And Not fileToAdd = "" Then
                    ' The limit is checked before each add, so more than 9 means 10 are already
                    ' listed: with 9 listed and 3 new files chosen, one is added, then the message
                    ' shows and the rest are dropped.
                    If FilestosubmitLBX.Items.Count > 9 Then
                        MsgBox("More than 10 files cannot be submitted in a DorteMex job.  Multiple PDFs can be merged together using the right click menu when two PDFs are selected in the main DDM window.", MsgBoxStyle.Critical, "Too Many Files")
                        Exit For
                    ElseIf Not PdfHasPassword(fileToAdd) Then
                        ' Paths are stored as chosen: file names are case-sensitive here.
                        FilestosubmitLBX.Items.Add(fileToAdd)
                        edited = True
                    Else
                        MsgBox(fileToAdd + " is password protected and cannot be submitted in a DorteMex job.  Please first remove the password and then try to upload.", MsgBoxStyle.Critical, "Password Protected")
                    End If
                End If
            Next
            ' FileName stays empty when the dialog is cancelled, so the job is saved only after a
            ' pick; resetting it below keeps a later cancel from looking like a pick.
            If AddFilesDLG.FileName <> "" Then
                SaveTheJob(False)
            End If
            AddFilesDLG.FileName = ""
        End If
    End Sub

    ''' <summary>
    ''' A file whose password state cannot be read is treated as protected, so it is not added.
    ''' </summary>
    Private Function PdfHasPassword(ByVal pdfPath As String) As Boolean
        Try
            Return TypePassword.hasPassword(pdfPath, FileType.PDF)
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' A new scan always goes to the base GWSCAN name. An older scan there is first renamed to the
    ''' first free GWSCAN(n) name: with GWSCAN.PDF and GWSCAN(1).PDF present it becomes
    ''' GWSCAN(2).PDF. w is 1 in that case and 3 when there was no earlier file, and it is passed to
    ''' StartScan.
    ''' </summary>
    Private Sub ScanBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanBTN.Click
        Dim w As Long = 1
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", MsgBoxStyle.Critical, "No client Selected")
        Else
            Dim selClientCMBI As WhichClientCMBItem = WhichClientCMB.SelectedItem
            Dim pathForScan As String = DorteMexBatch.BuildScanPath(selClientCMBI.Path)
            ' Only the file name is upper-cased (GWSCAN.PDF): the folders are case-sensitive here.
            If pathForScan <> "ERROR" Then pathForScan = Path.Combine(Path.GetDirectoryName(pathForScan), Path.GetFileName(pathForScan).ToUpper)

            If pathForScan = "ERROR" Then
                Exit Sub
            End If
            If My.Computer.FileSystem.FileExists(pathForScan) Then
                Dim fileCount As Long
                fileCount = 1
                While My.Computer.FileSystem.FileExists(pathForScan.Replace("GWSCAN", "GWSCAN(" + fileCount.ToString + ")"))
                    fileCount += 1
                End While
                Try
                    FileSystem.Rename(pathForScan, pathForScan.Replace("GWSCAN", "GWSCAN(" + fileCount.ToString + ")"))
                    ' If the old scan was in the job, its new name is added; the base name stays
                    ' listed and now refers to the new scan.
                    If FilestosubmitLBX.Items.Contains(pathForScan) Then
                        FilestosubmitLBX.Items.Add(pathForScan.Replace("GWSCAN", "GWSCAN(" + fileCount.ToString + ")"))
                    End If
                Catch ex As Exception
                    MsgBox("Unable to rename " + pathForScan + " the file may locked or in use.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Rename Error")
                    Exit Sub
                End Try
            Else
                w = 3
            End If
            ' CLng of True is -1 and of False is 0 in Visual Basic, so StartScan gets -1 for
            ' duplex.
            Dim duplex As Long = CLng(DuplexCHK.Checked)
            Dim scanner = New Scan()
            Dim JobID = scanner.StartScan(w, pathForScan, duplex)
            ' A JobID of -1 leaves the file list, edited flag and saved job unchanged.
            If JobID = -1 Then
                Exit Sub
            End If
            edited = True
            If Not FilestosubmitLBX.Items.Contains(pathForScan) Then
                FilestosubmitLBX.Items.Add(pathForScan)
            End If
            If saveNow Then
                SaveTheJob(False)
            End If
        End If
    End Sub

    Private Sub RemoveFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFilesBTN.Click
        Dim i As Integer
        ' Walking from the end means RemoveAt never shifts an index the loop has yet to visit.
        For i = FilestosubmitLBX.Items.Count - 1 To 0 Step -1
            If FilestosubmitLBX.SelectedItems.Contains(FilestosubmitLBX.Items.Item(i)) Then
                FilestosubmitLBX.Items.RemoveAt(i)
            End If
        Next
        If saveNow Then
            SaveTheJob(False)
        End If
        edited = True
    End Sub

    ''' <summary>
    ''' Column and order of the last header click, kept between clicks so a second click on the same
    ''' column reverses the order.
    ''' </summary>
    Dim jobLastSort As ColumnHeader
    Dim jobSortOrder As System.Windows.Forms.SortOrder

    Private Sub JobsLVW_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles JobsLVW.ColumnClick

        ' Get the new sorting column.
        Dim new_sorting_column As ColumnHeader = JobsLVW.Columns(e.Column)

        ' Figure out the new sorting order.
        Dim sort_order As System.Windows.Forms.SortOrder
        If jobLastSort Is Nothing Then
            ' New column. Sort ascending.
            sort_order = SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(jobLastSort) Then
                ' Same column. Switch the sort order.
                If jobSortOrder = SortOrder.Ascending Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = SortOrder.Ascending
            End If
        End If

        ' Save the new sorting column.
        jobLastSort = new_sorting_column
        jobSortOrder = sort_order

        ' Display the new sort order.
        JobsLVW.ListViewItemSorter = New GWLVWSort(e.Column, sort_order)

        ' Sort.
        JobsLVW.Sort()


    End Sub

    ''' <summary>
    ''' Headers and rows use default drawing; the row handler only adjusts the state image first.
    ''' </summary>
    Private Sub JobsLVW_DrawColumnHeader(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles JobsLVW.DrawColumnHeader

        e.DrawDefault = True
    End Sub

    Private Sub JobsLVW_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles JobsLVW.DrawItem
        e.DrawDefault = True

        ' SubItems(2) holds the status field from GW.CFG, since subitem 1 is the client folder;
        ' any status but "Completed" gets state image 2.
        If Not (e.Item.SubItems(2).Text = "Completed") Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    Private Sub JobsLVW_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles JobsLVW.ItemChecked

        ' Applies the same status rule again after a row's check state changes.
        If Not (e.Item.SubItems(2).Text = "Completed") Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    Private Sub CheckAllCBK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckAllCBK.CheckedChanged

        ' Each assignment that changes a row's check raises JobsLVW_ItemChecked for that row.
        For Each checkItem As ListViewItem In JobsLVW.Items
            checkItem.Checked = CheckAllCBK.Checked
        Next
    End Sub

    Private Sub ExitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBTN.Click
        Close()
    End Sub

    ''' <summary>
    ''' Each GW.CFG line splits on "&gt;&lt;" into id, path, status, then the remaining fields. The
    ''' row text is the id, subitem 1 the client name from the path, then fields 2 on, and the full
    ''' path last. Lines written by RebuildGWFile end in "&gt;&lt;", so their last field is an empty
    ''' subitem before the path.
    ''' </summary>
    Private Sub LoadListView()
        JobsLVW.Items.Clear()
        Dim gwFile As String
        Dim showComp As Boolean = ShowCompleteCHK.Checked
        If My.Computer.FileSystem.FileExists(Path.Combine(dbfPath, "GW.CFG")) Then
            gwFile = My.Computer.FileSystem.ReadAllText(Path.Combine(dbfPath, "GW.CFG"))
            ' Windows line breaks are turned into line feeds first, so one split handles either
            ' ending.
            Dim jobs() As String = Split(gwFile.Replace(vbCrLf, vbLf), vbLf)
            ReDim gwJobs(jobs.GetUpperBound(0))
            gwJobs = jobs
            For Each savedJob As String In gwJobs

                If Not savedJob.Trim = "" Then
                    Dim jobDefs As String() = Split(savedJob, "><")
                    ' A row whose status is "Downloaded" is left out while ShowCompleteCHK is
                    ' checked.
                    If Not (jobDefs(2) = "Downloaded" And showComp) Then
                        Dim jobLVItem As New ListViewItem
                        jobLVItem.Text = jobDefs(0)
                        Dim clientFolder As String = GetClientFolderFromPath(jobDefs(1))
                        jobLVItem.SubItems.Add(clientFolder)
                        Dim i As Integer
                        For i = 2 To jobDefs.GetUpperBound(0)
                            jobLVItem.SubItems.Add(jobDefs(i))
                        Next
                        jobLVItem.SubItems.Add(jobDefs(1))
                        If Not (jobLVItem.SubItems(2).Text = "Completed") Then
                            jobLVItem.StateImageIndex = 2
                        End If
                        JobsLVW.Items.Add(jobLVItem)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub ShowCompleteCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowCompleteCHK.CheckedChanged
        ' dataPath is Nothing until the form's data is set, and this event can fire before that.
        If Not IsNothing(dataPath) Then
            LoadListView()
        End If
    End Sub

    ''' <summary>
    ''' Replaces GW.CFG with one line per job in the service reply, then reloads the list. Answering
    ''' No leaves the file untouched.
    ''' </summary>
    Private Sub RebuildGWFile()
        Dim dbPath As String = dataPath
        If MsgBox("This will rebuild your DorteMex database.  Are you sure you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground, "Rebuild") = MsgBoxResult.No Then
            Exit Sub
        End If
        ' Trailing backslashes and then "#" are trimmed: "D:\DATA\#\" becomes "D:\DATA\".
        If dbPath.Contains("#") Then
            dbPath = dbPath.TrimEnd("\")
            dbPath = dbPath.TrimEnd("#")
        End If
        Dim port As New DorteMex.PrimaryServicesClient
        port.ClientCredentials.UserName.UserName = login
        port.ClientCredentials.UserName.Password = pw
        Dim qCrit As New DorteMex.jobQueryCriteria
        ' On a pool thread: see GetTokens.
        Dim status = Threading.Tasks.Task.Run(Function() port.getJobStatus(qCrit)).Result
        If status.error Then
            MsgBox("Error code: " + status.errorCode.ToString() + " Error Summary: " + status.errorSummary.ToString() + " Error Detail: " + status.errorDetails.ToString())
        Else
            Dim jobs() As DorteMex.job = status.jobs
            MsgBox("Returned " + jobs.Count.ToString + " jobs.")

            Dim ary(jobs.GetUpperBound(0)) As String
            Dim i As Long = 0
            For Each tempJob In jobs
                Dim SSN As String = tempJob.clientId
                ' InStr is 1-based, so Substring keeps the text through the first space and Trim
                ' then drops it: "ABC 123" becomes "ABC".
                If InStr(SSN, " ", CompareMethod.Binary) > 0 Then
                    SSN = SSN.Substring(0, InStr(SSN, " ", CompareMethod.Binary))
                End If
                SSN = SSN.Trim
                Dim jobPath As String = getPathFromSSN(SSN)
                If jobPath = "" Then
                    If intOrExt Then
                        ' External layout CLIENTS\<first letter>\<name>\TAX\<TAXYEAR>\DorteMex,
                        ' the form GetClientFolderFromPath reads the client name back from.
                        jobPath = Path.Combine(DortemexStatus.extDataPath, "CLIENTS", tempJob.clientName.Substring(0, 1), tempJob.clientName, "TAX", TAXYEAR, "DorteMex")
                    Else
                        Dim SSNLong As Long = Val(GWDownload.decryptSSN(SSN))

                        ' The folder is the last digit of the decrypted number padded to nine
                        ' digits: 12345 becomes "000012345", so the job goes under
                        ' dbPath\5\<encSSN>\documents\DORTEMEX, the layout GetClientFolderFromPath
                        ' splits on "\DOCUMENTS\DORTEMEX".
                        jobPath = Path.Combine(dbPath, SSNLong.ToString("000000000").Last, SSN, "documents", "DORTEMEX")
                    End If
                Else
                    ' A client found in the combo keeps its path with a DORTEMEX folder added.
                    jobPath = Path.Combine(jobPath, "DORTEMEX")
                End If
                ' Field order is id, path, status, submitted time, completed time, type, with a
                ' trailing "><" that LoadListView reads as one more empty field.
                ary(i) = tempJob.id.ToString + "><" + jobPath + "><" + tempJob.status.ToString + "><" + tempJob.submittedTime.ToString + "><" + tempJob.completedTime.ToString + "><" + tempJob.type + "><"
                i += 1
            Next
            ' WriteAllLines overwrites the whole file, so local lines for jobs the service did not
            ' return are lost.
            System.IO.File.WriteAllLines(Path.Combine(dbfPath, "GW.CFG"), ary)
        End If
        ' Runs after an error reply too, showing the file as it was.
        LoadListView()
    End Sub
End Class
