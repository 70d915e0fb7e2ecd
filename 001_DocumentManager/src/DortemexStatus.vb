Imports Ionic.Zip
Imports System.IO

Class DortemexStatus
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Globals"
    Private gwJobs As String()                       'Holds the DorteMex.cfg contents
    ''' <summary>
    ''' Returns the client folder for an id when DDM.intOrExt is True.
    ''' </summary>
    Private Declare Function EDMMGR Lib "..\FT\EDMMGR.DLL" (ByVal idNum As String) As String

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" _
               (ByVal AppName As String, ByVal KeyName As String, _
                ByVal keydefault As String, ByVal FileName As String) As Long

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, _
  ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, _
  ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Filled by getLoginInfo and passed to every service client and to the upload and download
    ''' dialogs.
    ''' </summary>
    Private login, pw As String                      'Globals to hold GW Login credentials
    'Class level variable to hold the added files and ready values before editing.
    Private previousCMBSelection As Object

    ''' <summary>
    ''' Set True on load; a change handler sets it False for one pass to skip the next selection
    ''' change.
    ''' </summary>
    Private Property handleChange As Boolean
    ''' <summary>
    ''' Set when the job screen changes and cleared when a client is loaded or a job is saved.
    ''' </summary>
    Private Property edited As Boolean

#End Region

#Region "Saved Job Screen"

    ''' <summary>
    ''' Both list views are OwnerDraw; without DrawDefault = True in these handlers nothing would be
    ''' painted.
    ''' </summary>
    Private Sub SavedJobsLVW_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles SavedJobsLVW.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    Private Sub SavedJobsLVW_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles SavedJobsLVW.DrawItem
        e.DrawDefault = True
        ' Subitem 2 is the Ready column, holding Boolean.ToString ("True"/"False"). State image 2
        ' marks a row as not ready, and SubmitBTN_Click skips rows with that index.
        If e.Item.SubItems(2).Text <> "True" Then e.Item.StateImageIndex = 2
    End Sub


    Private Sub SavedJobsLVW_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles SavedJobsLVW.ItemChecked
        ' Checking or unchecking a row resets its state image to the checkbox image, so the
        ' not-ready marker has to be reapplied here.
        If e.Item.SubItems(2).Text <> "True" Then e.Item.StateImageIndex = 2
    End Sub

    Private Sub LoadSavedJob(ByVal wci As WhichClientCMBItem)
        'This sub looks for job files and re-creates the job screen based on the name

        'Build a string with the GW path in the DDE Directory
        Dim GWPath As String = DDM.dbfPath.TrimEnd("\"c) & "\DorteMex"
        Dim gw As GWJobToSend           'Stores the parsed GWSaved ID and type from the filename
        Dim jobExists As Boolean
        If My.Computer.FileSystem.DirectoryExists(GWPath) = False Then My.Computer.FileSystem.CreateDirectory(GWPath)

        'First look for a file in the DorteMex folder that has the wci.encssn in the name
        'If it is there, that is a saved job.  Populate the dialogue.
        If My.Computer.FileSystem.GetFiles(GWPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
            jobExists = True

            'Build a GWJobToSend to parse out the filename
            ClearJobScreen(jobExists)
            ' The file name is looked up again only after ClearJobScreen has run.
            gw = New GWJobToSend(Path.GetFileName(My.Computer.FileSystem.GetFiles(GWPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0)))

            'read the contents of gw.filename and add to files to submit LBox
            FilestosubmitLBX.Items.Clear()
            Dim fileListStream As StreamReader = My.Computer.FileSystem.OpenTextFileReader(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex\" & gw.toFilename)
            While Not fileListStream.EndOfStream
                FilestosubmitLBX.Items.Add(fileListStream.ReadLine)
            End While
            fileListStream.Close()

            'Check for job type 0-3
            Select Case gw.jobType
                ' Job type codes are 0 Organize only, 1 Trades, 2 Populate, 3 both. Each checkbox
                ' change fires its handler, which saves the job with readyToSend False; a job that
                ' was ready is saved again as ready afterwards. Any other code leaves both boxes
                ' cleared.
                Case "0"
                    Me.PopulateCHK.Checked = False
                    Me.TradesCHK.Checked = False
                Case "1"
                    PopulateCHK.Checked = False
                    TradesCHK.Checked = True
                Case "2"
                    PopulateCHK.Checked = True
                    TradesCHK.Checked = False
                Case "3"
                    PopulateCHK.Checked = True
                    TradesCHK.Checked = True
            End Select

            'Add email
            EmailTXT.Text = gw.emailAddress
            ' Checking the box fires EmailCHK_CheckedChanged, which saves the job again because
            ' the text is not empty.
            If gw.emailAddress <> "" Then EmailCHK.Checked = True

            'Check for ReadyToSend 
            If gw.readyToSend = True Then SaveTheJob(True)

        Else
            'There is not a saved GW job file.  This is a new client to start a job for.
            jobExists = False
            ClearJobScreen(jobExists)
        End If
    End Sub

    Private Sub SaveTheJob(ByVal isReady As Boolean)

        'Checks for a combination of SSN/activity type
        ' Will overwrite an active job set with new data

        If IsNothing(Me.WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before saving.", MsgBoxStyle.Critical, "No Client Selected")
            Exit Sub
        End If
        'retrieve SSN, name and path from SavedJobs comboboxitem object
        Dim wci As WhichClientCMBItem
        wci = DirectCast(Me.WhichClientCMB.SelectedItem, WhichClientCMBItem)


        'Get job parameters.  (SSN, type, email, filename, user, readyToSend, createdDate)
        'Does this combination exist?
        Dim gw As GWJobToSend           'Stores the parsed GWSaved ID and type from the filename
        If My.Computer.FileSystem.GetFiles(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex", FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
            'build new gwjob object from existing file
            gw = New GWJobToSend(Path.GetFileName(My.Computer.FileSystem.GetFiles(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex", FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0)))
        End If


        'Check for checked options
        Dim gwJobType As Long
        ' Trades adds 1 and Populate adds 2 to the type code. For example, both checked gives 1 +
        ' 2 = 3.
        If PopulateCHK.Checked = True And TradesCHK.Checked = True Then
            gwJobType = 3
        ElseIf PopulateCHK.Checked = True Then
            gwJobType = 2
        ElseIf TradesCHK.Checked = True Then
            gwJobType = 1
        Else
            gwJobType = 0
        End If

        'Build the email string
        Dim emailString As String = ""

        'Check for valid email if checked
        If EmailCHK.Checked = True Then
            emailString = EmailTXT.Text
            If emailString.Contains("@") = False Or emailString = "" Then
                MsgBox("Please enter valid email address.", MsgBoxStyle.Critical, "Invalid Email")
                EmailTXT.Focus()
                Exit Sub
            End If
        End If

        'Gather the rest of the information to craft saved file
        Dim createdDatestring As String = Date.Today.ToString("d")
        ' The created date becomes part of the job file name, and GWJobToSend reads it back from
        ' there, so "/" must not remain in it.
        createdDatestring = createdDatestring.Replace("/", "-")

        'Create a new GWJobToSend 
        Dim newJob As New GWJobToSend
        newJob.encSSN = wci.encSSN
        newJob.jobType = gwJobType.ToString
        newJob.emailAddress = emailString
        newJob.userName = Environment.UserName
        'This shouldn't ever occur but just in case.
        If IsNothing(gw) = False Then
            newJob.createdDate = gw.createdDate
            newJob.readyToSend = gw.readyToSend
        Else
            newJob.createdDate = createdDatestring
            newJob.readyToSend = False
        End If

        'Get ready to send variable from parameter
        newJob.readyToSend = isReady

        'Create file & save data to it
        'If GW path does not already exist, create
        If My.Computer.FileSystem.DirectoryExists(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex") = False Then
            MkDir(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex")
        End If

        'Create / Overwrite file  If file exists already, delete it first
        Dim GWPath As String = DDM.dbfPath.TrimEnd("\"c) & "\DorteMex"
        ' Only the first file whose name starts with encSSN is deleted before the new one is
        ' written.
        If My.Computer.FileSystem.GetFiles(GWPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
            My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.GetFiles(GWPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0))
        End If

        'Fresh creation
        Dim GWFilewriter As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex\" & newJob.toFilename, False)
        ' Cycle through the files added to the submit folder and write to the file.
        For Each fileItem As String In FilestosubmitLBX.Items
            ' One path per line; LoadSavedJob and SubmitBTN_Click read the file back line by line.
            GWFilewriter.WriteLine(fileItem)
        Next

        GWFilewriter.Close()

        'Load result to Listview -> Update savedjobstab listview if needed
        AddJobtoListview(newJob)

        'Update the global edited flag
        edited = False

    End Sub

    ''' <summary>
    ''' Keeps at most one row per client. The row Name is encSSN, and the subitems are 0 blank, 1
    ''' name, 2 ready, 3 job type, 4 date, 5 user, 6 tokens, 7 job file path. DrawItem reads index 2
    ''' and SubmitBTN_Click reads 1 and 7, so the order must not change.
    ''' </summary>
    Private Sub AddJobtoListview(ByVal savedJob As GWJobToSend)

        Dim jobTypeString As String = ""    'Stores the longform job type
        Dim tokens As String = ""           'Holds tokens needed count

        'Build new listviewitem from saved job
        Dim gw As GWJobToSend
        gw = savedJob

        Dim lvItem As New ListViewItem

        'If there is a saved job already 
        If SavedJobsLVW.Items.Find(gw.encSSN, False).Count > 0 Then
            SavedJobsLVW.Items.Remove(SavedJobsLVW.Items.Find(gw.encSSN, False)(0))
        End If

        'Add the client name from SSN
        lvItem.SubItems.Add(getNameFromSSN(gw.encSSN))
        lvItem.Name = gw.encSSN
        lvItem.SubItems.Add(gw.readyToSend.ToString)

        'Match job type & tokens                    Populate       Trades
        '                                           0              1
        Select Case CDbl(Val(gw.jobType))
            ' The estimate is 1 token for Organize, plus 1 for Populate, plus 1 for Trades,
            ' matching the checkbox handlers.
            Case 0
                jobTypeString = "ORGANIZE"
                tokens = "1"
            Case 1
                jobTypeString = "ORGANIZE_TRADES"
                tokens = "2"
            Case 2
                jobTypeString = "POPULATE"
                tokens = "2"
            Case 3
                jobTypeString = "POPULATE_TRADES"
                tokens = "3"
        End Select

        lvItem.SubItems.Add(jobTypeString)
        lvItem.SubItems.Add(gw.createdDate)
        lvItem.SubItems.Add(gw.userName)
        lvItem.SubItems.Add(tokens)
        lvItem.SubItems.Add(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex\" & gw.toFilename)

        'If the job is not ready, set bad listview icon
        If gw.readyToSend = False Then lvItem.StateImageIndex = 2
        SavedJobsLVW.Items.Add(lvItem)
    End Sub

    Private Function getPathFromSSN(ByVal encSSN As String) As String
        'Scans WCI combo cbx and returns path based on SSN
        For Each itm As WhichClientCMBItem In WhichClientCMB.Items
            If itm.encSSN = encSSN Then Return itm.Path
        Next
        Return ""
    End Function
    Private Function getNameFromSSN(ByVal encSSN As String) As String
        'Scans WCI combo cbx and returns name based on SSN
        For Each itm As WhichClientCMBItem In WhichClientCMB.Items
            If itm.encSSN = encSSN Then Return itm.Text
        Next
        Return ""
    End Function

    ''' <summary>
    ''' When handleChange is False, this call only resets it to True and does nothing else. That
    ''' lets a reverted selection pass through without reloading the job.
    ''' </summary>
    Private Sub WhichClientCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WhichClientCMB.SelectedIndexChanged
        '1.  this event handler does not need to while the drop down is being populated (loading routine)
        'so we check handlechange.  Set it to true in load.  Probably not needed but keeps from checking
        'for savejob and prompting when you are just loading from file (which overwrites.)

        If handleChange = True Then

            Dim z As MsgBoxResult
            If edited = True And IsNothing(previousCMBSelection) = False Then
                z = MsgBox("Changes have not been saved/submitted.  Do you wish to continue?  (Changes will be lost.)", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Change Client")
                If z = MsgBoxResult.No Then
                    handleChange = False
                    ' Setting SelectedItem raises this event again at once. That nested call sees
                    ' handleChange False, skips the load and sets the flag back to True.
                    WhichClientCMB.SelectedItem = previousCMBSelection
                    Exit Sub
                End If
            End If
            LoadSavedJob(DirectCast(WhichClientCMB.SelectedItem, WhichClientCMBItem))
            edited = False
        End If
        handleChange = True
    End Sub

    Private Sub HelpLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        MsgBox("Populate add-on: allows you to import a client’s data into Fabrikam. See help text for a list of forms. Cost = 1 token." & vbNewLine & vbNewLine & "Trade add-on: allows you to gather a client’s data from consolidated Forms 1099 and 1099-B and to import that data into Fabrikam. (From the Data Entry, click Import>DorteMex Trades).", MsgBoxStyle.Information, "Job Options")
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim instructions As String
        instructions = "Follow the steps to submit a DorteMex job.  to Submit multiple jobs, follow the steps to save a job then select a new client at Step 1 and repeat the process until all clients are saved ready to submit." & vbNewLine & vbNewLine & _
            "Step 1:  Click 'Select Client' to select or change which client needs a job." & vbNewLine & vbNewLine & _
            "Step 2: Select the job types desired (by default, all Jobs begin with Organize)  You may select Populate or Trades or both." & vbNewLine & vbNewLine & _
            "Step 3: Select 'Add Files' to browse for PDF documents; you may also select 'Scan' to scan client documents now." & vbNewLine & vbNewLine & _
            "Step 4 (Optional):  To receive an e-mail once the job is complete, mark the box and enter your email address." & vbNewLine & vbNewLine & _
            "Step 5:  Click 'Save' once all files have been added to this clients" & vbNewLine & vbNewLine & _
            "Step 6: Submit selected jobs.  You may unselect a job or right-click and delete a job that is not ready to submit." & vbNewLine & vbNewLine & _
            "Once a job is completed, it is available to download.  To show previously downloaded jobs, clear the 'Hide downloaded jobs' box."
        MessageBox.Show(instructions, "DorteMex Insturctions", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Handles Enter, so the selection restored on "No" is the one held when the
    ''' combobox got focus.
    ''' </summary>
    Private Sub WhichClientCMB_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WhichClientCMB.Enter
        previousCMBSelection = WhichClientCMB.SelectedItem
    End Sub

    Private Sub PopulateCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopulateCHK.CheckedChanged
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked = True Then
                Me.TokensNeededLBL.Text = "3"

            Else
                Me.TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked = True Then
                Me.TokensNeededLBL.Text = "2"
            Else
                Me.TokensNeededLBL.Text = "1"
            End If
        End If
        ' SaveTheJob shows a message and returns when no client is selected, so toggling an option
        ' first only warns.
        SaveTheJob(False)
        ' This is set after the save, so the change-client prompt still appears after an option
        ' change.
        edited = True
    End Sub

    Private Sub TradesCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TradesCHK.CheckedChanged
        If TradesCHK.Checked = True Then
            If Me.PopulateCHK.Checked = True Then
                Me.TokensNeededLBL.Text = "3"
            Else
                Me.TokensNeededLBL.Text = "2"
            End If
        Else
            If Me.PopulateCHK.Checked = True Then
                TokensNeededLBL.Text = "2"
            Else
                Me.TokensNeededLBL.Text = "1"
            End If
        End If
        SaveTheJob(False)
        edited = True
    End Sub

    ''' <summary>
    ''' Saves only when an address is typed. When the box is unchecked, SaveTheJob stores an empty
    ''' address.
    ''' </summary>
    Private Sub EmailCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailCHK.CheckedChanged
        'Check for no email address
        If EmailTXT.Text <> "" Then SaveTheJob(False)
    End Sub

    Private Sub EmailTXT_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailTXT.Leave
        If EmailCHK.Checked = True Then SaveTheJob(False)
    End Sub

    Private Sub ReadyBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadyBTN.Click
        'No need to validate since the saving routine checks for valid email
        Dim ready As Boolean = True
        SaveTheJob(ready)
        'Update listview by redrawing
        If SavedJobsLVW.Items.Count > 0 Then
            ' Redrawing runs DrawItem, which reapplies the not-ready marker after the ready flag
            ' changed.
            SavedJobsLVW.RedrawItems(0, SavedJobsLVW.Items.Count - 1, True)
        End If
    End Sub

    Private Sub AddFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFilesBTN.Click
        ' Any error in the loop moves on to the next statement, so a failing password check skips
        ' that file instead of stopping.
        On Error Resume Next
        If IsNothing(Me.WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", MsgBoxStyle.Critical, "No client Selected")
            Exit Sub
        End If

        'retrieve SSN, name and path from SavedJobs comboboxitem object
        Dim wci As WhichClientCMBItem
        wci = DirectCast(Me.WhichClientCMB.SelectedItem, WhichClientCMBItem)

        AddFilesDLG.InitialDirectory = wci.Path
        AddFilesDLG.ShowDialog()

        Dim fileName As String      'tempstring

        For Each fileName In AddFilesDLG.FileNames()
            If (FilestosubmitLBX.Items.Contains(fileName.ToUpper) = False) And fileName <> "" Then
                ' Nine or fewer entries may take one more, so the list stops at 10 files.
                If FilestosubmitLBX.Items.Count > 9 Then
                    MsgBox("More than 10 files cannot be submitted in a DorteMex job.  Multiple PDFs can be merged together using the right click menu when two PDFs are selected in the main DDM window.", MsgBoxStyle.Critical, "Too Many Files")
                    Exit For
                End If

                Dim pwCheck As Integer = -1
                pwCheck = If(TypePassword.hasPassword(fileName, DDM.FileType.PDF), 1, 0)
                If pwCheck = 0 Then
                    ' Paths are stored upper-case; ScanBTN_Click relies on this when it replaces
                    ' "GWSCAN" in a path.
                    FilestosubmitLBX.Items.Add(fileName.ToUpper)
                    edited = True
                ElseIf pwCheck = 1 Then
                    MsgBox(fileName & " is password protected and cannot be submitted in a DorteMex job.  Please first remove the password and then try to upload.", MsgBoxStyle.Critical, "Password Protected")
                End If
            End If
        Next
        ' Saves even when the dialog was cancelled and nothing was added.
        SaveTheJob(False)
        ' Cleared so the next dialog does not preselect the last names.
        AddFilesDLG.FileName = ""
    End Sub

    Private Sub ScanBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanBTN.Click

        Dim scanretVal As Long
        Dim dupValue As Long
        Dim scanFileName As String
        Dim loopItr As Long = 1
        Dim renameItr As Long

        'we need to scan to the client path

        If IsNothing(Me.WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", MsgBoxStyle.Critical, "No client Selected")
            Exit Sub
        End If

        'retrieve SSN, name and path from SavedJobs comboboxitem object
        Dim wci As WhichClientCMBItem
        wci = DirectCast(Me.WhichClientCMB.SelectedItem, WhichClientCMBItem)
        'Need to fiugre out which scans exist and increment
        scanFileName = DorteMexBatch.BuildScanPath(wci.Path).ToUpper
        ' BuildScanPath signals failure with "ERROR"; the comparison is made after ToUpper.
        If scanFileName = "ERROR" Then
            Exit Sub
        End If


        'Does that file name exist?
        If FilestosubmitLBX.Items.Contains(scanFileName) = False Then
            ' An older scan at the same path is renamed to the lowest free gwScan(n) and kept in
            ' the list, so the new scan can reuse the name. Replace is case-sensitive, which is
            ' why the path was upper-cased, and it changes every "GWSCAN" in the path.
            If My.Computer.FileSystem.FileExists(scanFileName) Then
                renameItr = 1

                While My.Computer.FileSystem.FileExists(scanFileName.Replace("GWSCAN", "gwScan(" & renameItr.ToString & ")"))
                    renameItr += 1
                End While

                Try
                    Rename(scanFileName, scanFileName.Replace("GWSCAN", "gwScan(" & renameItr.ToString & ")"))
                    FilestosubmitLBX.Items.Add(scanFileName.Replace("GWSCAN", "gwScan(" & renameItr.ToString & ")"))
                Catch ex As Exception
                    MsgBox("Unable to rename " & scanFileName & " the file may locked or in use.", MsgBoxStyle.Exclamation, "Rename Error")
                    Exit Sub

                End Try
            End If
        Else
            loopItr = 3
        End If
        ' CLng(True) is -1 and CLng(False) is 0.
        dupValue = CLng(DuplexCHK.Checked)
        'loopItr tracks which scan number is being created.

        Dim objScan As New Scan
        scanretVal = objScan.StartScan(loopItr, scanFileName, dupValue)
        ' On -1 nothing is added and the job is not saved.
        If scanretVal = -1 Then
            Exit Sub                                        'User cancelled, scans not done, Quit
        End If

        edited = True

        If FilestosubmitLBX.Items.Contains(scanFileName) = False Then FilestosubmitLBX.Items.Add(scanFileName)

        'need to resave the job now.
        SaveTheJob(False)
    End Sub

    Private Sub RemoveFilesBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFilesBTN.Click
        ' Walks backwards so RemoveAt does not shift items not yet visited.
        Dim loopItr As Integer = FilestosubmitLBX.Items.Count - 1
        While loopItr >= 0
            If FilestosubmitLBX.SelectedItems.Contains(FilestosubmitLBX.Items.Item(loopItr)) = True Then FilestosubmitLBX.Items.RemoveAt(loopItr)
            loopItr -= 1
        End While
        SaveTheJob(False)
        edited = True
    End Sub

    'Clears all the items
    Private Sub ClearJobScreen(ByVal JobExists As Boolean)
        ' The handlers are detached while clearing, so no job is saved for the selected client here.
        RemoveHandler TradesCHK.CheckedChanged, AddressOf TradesCHK_CheckedChanged
        RemoveHandler PopulateCHK.CheckedChanged, AddressOf PopulateCHK_CheckedChanged
        RemoveHandler EmailCHK.CheckedChanged, AddressOf EmailCHK_CheckedChanged
        TradesCHK.Checked = False
        PopulateCHK.Checked = False
        FilestosubmitLBX.Items.Clear()
        EmailCHK.Checked = False
        EmailTXT.Text = ""
        AddHandler TradesCHK.CheckedChanged, AddressOf TradesCHK_CheckedChanged
        AddHandler PopulateCHK.CheckedChanged, AddressOf PopulateCHK_CheckedChanged
        AddHandler EmailCHK.CheckedChanged, AddressOf EmailCHK_CheckedChanged
        Me.TokensNeededLBL.Text = "1"

        If JobExists = False Then
            ' This relies on late binding (SelectedItem is an Object) and needs a selected client.
            ' It removes any stale row and reloads the saved-jobs list.
            RemoveSavedJob(WhichClientCMB.SelectedItem.encssn)
        End If

    End Sub

    Private Sub SavedJobsLVW_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavedJobsLVW.DoubleClick
        If SavedJobsLVW.SelectedItems.Count = 1 Then
            ' FindString matches the start of the display text, case-insensitive, and returns the
            ' first hit. It returns -1 when nothing matches, which clears the selection.
            WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(SavedJobsLVW.SelectedItems(0).SubItems(1).Text)
        End If
    End Sub

    Private Sub LoadJobCNTXT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadJobCNTXT.Click
        If SavedJobsLVW.SelectedItems.Count = 1 Then
            WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(SavedJobsLVW.SelectedItems(0).SubItems(1).Text)
        End If
    End Sub

    Private Sub RemoveJobCNTXT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveJobCNTXT.Click
        If SavedJobsLVW.SelectedItems.Count = 1 Then
            RemoveSavedJob(SavedJobsLVW.SelectedItems(0).Name)
        End If
    End Sub

    ''' <summary>
    ''' Clears the whole list, deletes the first job file for this client, then rebuilds every row
    ''' from the files on disk. A missing file is ignored by the empty Catch.
    ''' </summary>
    Private Sub RemoveSavedJob(ByVal encSSN As String)
        SavedJobsLVW.Items.Clear()
        'remove from disk
        Try
            My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.GetFiles(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex", FileIO.SearchOption.SearchTopLevelOnly, encSSN & "*")(0))
        Catch ex As Exception

        End Try

        'Reload Saved Jobs
        For Each jobFile As String In My.Computer.FileSystem.GetFiles(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex")
            jobFile = Path.GetFileName(jobFile)
            Dim gw As New GWJobToSend(jobFile)
            AddJobtoListview(gw)
        Next
    End Sub

    ''' <summary>
    ''' Each checked, ready job is zipped into &lt;client&gt;\DorteMex\gwtosend.zip, replacing any
    ''' earlier zip there. Any folder or zip error ends the whole submit before anything is
    ''' uploaded.
    ''' </summary>
    Private Sub SubmitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitBTN.Click
        'Make a list of FQ ZipFilePaths
        If SavedJobsLVW.CheckedItems.Count = 0 Then
            MsgBox("You must first scan in documents to be uploaded.", MsgBoxStyle.Critical, "Nothing To Upload")
            Exit Sub
        End If

        Dim upLoadList As New List(Of GWJobToSend)

        For Each item As ListViewItem In SavedJobsLVW.CheckedItems
            'Verify icon not bad icon
            If item.StateImageIndex <> 2 Then

                ' write the Filelist file out to username/documents/DorteMex folder in local Dortemex folder
                Dim FQfilename As String = item.SubItems(7).Text
                ' Subitem 7 holds the job file path, and its name yields encSSN, type and the
                ' other job fields. The client is found by prefix match on the name in subitem 1.
                Dim gwU As New GWJobToSend(Path.GetFileName(FQfilename))

                'Add the ZipFilePath to the GWJobTosend (need the job SSN)
                'Create one zip file called gwtosend.zip.  This will combine all the listed files and upload them to the server.

                Dim clientItem As WhichClientCMBItem = DirectCast(WhichClientCMB.Items(WhichClientCMB.FindString(item.SubItems(1).Text)), WhichClientCMBItem)

                'Make sure directory path exists
                If My.Computer.FileSystem.DirectoryExists(clientItem.Path & "\DorteMex") = False Then
                    Try
                        My.Computer.FileSystem.CreateDirectory(clientItem.Path & "\DorteMex")
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
                        Exit Sub
                    End Try
                End If

                'Create file
                Dim zipFilePath As String = clientItem.Path & "\DorteMex" & "\gwtosend.zip"
                Try
                    Using zip As ZipFile = New ZipFile
                        'Add files to zip
                        Using flist As StreamReader = My.Computer.FileSystem.OpenTextFileReader(FQfilename)
                        While Not flist.EndOfStream
                            ' An empty archive folder stores every PDF at the zip root, so two
                            ' files with the same name cannot both be added.
                            zip.AddFile(flist.ReadLine, "")
                        End While
                        End Using
                        'save zipfile
                        zip.Save(zipFilePath)
                    End Using
                Catch ex As Exception
                    MsgBox("An error occured creating: " & zipFilePath & ".  " & ex.Message, MsgBoxStyle.Critical, "File Access Error")
                    Exit Sub
                End Try

                gwU.ZipFile = zipFilePath
                gwU.clientName = getNameFromSSN(gwU.encSSN)
                ' Results for this job are downloaded into the client's DorteMex folder.
                gwU.downloadFolder = getPathFromSSN(gwU.encSSN) & "\DorteMex"
                'Add the GWJobtoSend to the list to be uploaded
                upLoadList.Add(gwU)
            End If
        Next

        'Upload the jobs to GW, then remove the uploaded saved jobs
        'Reload Saved Jobs
        'Update listviews

        Dim uploadForm As New GWUpload(upLoadList, login, pw)
        uploadForm.ShowDialog()

        If IsNothing(uploadForm.uploaded) = False Then
            ' Only jobs the upload dialog reports as uploaded lose their saved job files.
            For Each uploadedSSN As String In uploadForm.uploaded
                RemoveSavedJob(uploadedSSN)
            Next
        End If
    End Sub

#End Region

#Region "Status Screen"

    Private Sub JobsLVW_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles JobsLVW.ColumnClick
        'Remembered between clicks for sorting the listview
        Static sortingOrder As SortOrder
        ' Static locals keep the last sort column and direction between clicks. A second click on
        ' an ascending column sorts it descending; anything else sorts ascending.
        Static sortedColumn As ColumnHeader
        Dim clickedColumn As ColumnHeader = Me.JobsLVW.Columns(e.Column)
        Dim sortDirection As SortOrder
        If sortedColumn Is Nothing Then
            sortDirection = SortOrder.Ascending
        Else
            If clickedColumn.Equals(sortedColumn) And sortingOrder = SortOrder.Ascending Then
                sortDirection = SortOrder.Descending
            Else
                sortDirection = SortOrder.Ascending
            End If
        End If
        sortedColumn = clickedColumn
        sortingOrder = sortDirection

        Me.JobsLVW.ListViewItemSorter = New GWLVWSort(e.Column, sortDirection)
        Me.JobsLVW.Sort()
    End Sub

    Private Sub JobsLVW_DrawColumnHeader(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles JobsLVW.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    Private Sub JobsLVW_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles JobsLVW.DrawItem
        e.DrawDefault = True
        ' Rows whose status is not Completed keep state image 2. DownloadBTN_Click then picks rows
        ' with index 1, so only checked Completed rows are sent for download.
        If e.Item.SubItems(2).Text <> "Completed" Then e.Item.StateImageIndex = 2
    End Sub

    Private Sub JobsLVW_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles JobsLVW.ItemChecked
        ' Reapplies the marker after a check change, which would otherwise set the image to 1 and
        ' make a non-completed row downloadable.
        If e.Item.SubItems(2).Text <> "Completed" Then e.Item.StateImageIndex = 2
    End Sub

    Private Sub CheckAllCBK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckAllCBK.CheckedChanged
        For Each item As ListViewItem In JobsLVW.Items
            ' Each change raises ItemChecked, which reapplies the marker on rows that are not
            ' completed.
            item.Checked = CheckAllCBK.Checked
        Next
    End Sub

    Private Sub ExitBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each GW.CFG line is one job with fields split by "&gt;&lt;": 0 id, 1 client path, 2 status,
    ''' 3 sent, 4 completed or downloaded date, 5 type, 6 download path. A row holds id, client
    ''' folder, fields 2 and up, and then the raw path in the hidden last column.
    ''' </summary>
    Private Sub LoadListView()
        ' Previously in getGWJobStatus
        JobsLVW.Items.Clear()
        Dim jobListasString As String
        ' The box reads "Hide downloaded jobs", so Checked means hide.
        Dim hideDownloaded As Boolean = Me.ShowCompleteCHK.Checked
        If My.Computer.FileSystem.FileExists(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG") Then
            jobListasString = My.Computer.FileSystem.ReadAllText(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG")
            ' A trailing CRLF leaves an empty last element, which the Trim test skips.
            Dim lines() As String = Split(jobListasString, vbCrLf)
            ReDim gwJobs(lines.GetUpperBound(0))
            gwJobs = lines
            For Each line In gwJobs
                If line.Trim <> "" Then
                    ' A non-blank line needs at least three fields, or reading the status fails.
                    Dim splitline() As String = Split(line, "><")
                    If (splitline(2) = "Downloaded" And hideDownloaded) Then
                        Continue For
                    End If
                    Dim LVI As New ListViewItem
                    LVI.Text = splitline(0)
                    Dim clientFolder As String = DDM.DdmTree1.GetClientFolderFromPath(splitline(1))
                    LVI.SubItems.Add(clientFolder)
                    For idx As Integer = 2 To splitline.GetUpperBound(0)
                        LVI.SubItems.Add(splitline(idx))
                    Next
                    LVI.SubItems.Add(splitline(1))
                    If LVI.SubItems(2).Text <> "Completed" Then LVI.StateImageIndex = 2
                    JobsLVW.Items.Add(LVI)
                End If
            Next
        End If
    End Sub

    Private Sub ShowCompleteCHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowCompleteCHK.CheckedChanged
        LoadListView()
    End Sub

    ''' <summary>
    ''' This is reached only through Ctrl+F2. It rebuilds GW.CFG from every job the service returns
    ''' and replaces the whole file.
    ''' </summary>
    Private Sub RebuildGWFile()
        'Thhis sub will create a GWCFG file from what it can remember and save time if the user loses the file
        Dim z As MsgBoxResult = MsgBox("This will rebuild your DorteMex database.  Are you sure you want to continue?", MsgBoxStyle.MsgBoxSetForeground + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Rebuild")
        If z = MsgBoxResult.No Then Exit Sub
        Dim pc As New DorteMex.DorteMex.PrimaryServicesClient
        pc.ClientCredentials.UserName.UserName = login
        pc.ClientCredentials.UserName.Password = pw

        Dim listcriteria As New DorteMex.DorteMex.jobQueryCriteria

        Dim jobstatusrsp As DorteMex.DorteMex.jobStatusQueryRsp = pc.getJobStatus(listcriteria)
        If jobstatusrsp.error Then

            MsgBox("Error code: " & jobstatusrsp.errorCode.ToString & " Error Summary: " & jobstatusrsp.errorSummary.ToString & " Error Detail: " & jobstatusrsp.errorDetails.ToString)
        Else
            Dim ar As DorteMex.DorteMex.job() = jobstatusrsp.jobs
            Dim ssn As String
            MsgBox("Returned " & jobstatusrsp.jobs.Count.ToString & " jobs.")
            ' The array has one slot per job. For example, 3 jobs give indices 0 to 2.
            Dim GWArray(ar.GetUpperBound(0)) As String
            Dim X As Long = 0
            Dim t1 As String
            For Each j As DorteMex.DorteMex.job In ar
                ssn = GWDownload.decryptSSN(j.clientId)
                t1 = ssn.Substring(0, 1) & "\" & j.clientId & "\documents\DorteMex"
                ' The trailing "><" leaves an empty seventh field (index 6), which the download
                ' handlers later overwrite with the download path.
                GWArray(X) = j.id.ToString & "><" & t1 & "><" & j.status.ToString & "><" & j.submittedTime.ToString & "><" &
                            j.completedTime.ToString & "><" & j.type & "><"
                X += 1

            Next
            ' Save the file
            System.IO.File.WriteAllLines(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG", GWArray)
        End If
        LoadListView()


    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each argument item is "jobId|clientFolder". GW.CFG is rewritten
    ''' for every job whose status is no longer Submitted, and the result is True if any was.
    ''' </summary>
    Private Sub CheckGWStatus(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim jobupdated As Boolean = False
        Dim pc As New DorteMex.DorteMex.PrimaryServicesClient
        pc.ClientCredentials.UserName.UserName = login
        pc.ClientCredentials.UserName.Password = pw
        Dim clientFolder As String
        For Each jobitm As String In e.Argument

            Dim listcriteria As New DorteMex.DorteMex.jobQueryCriteria
            clientFolder = jobitm.Split("|"c)(1)
            listcriteria.jobId = jobitm.Split("|"c)(0)
            Dim jobstatusrsp As DorteMex.DorteMex.jobStatusQueryRsp = pc.getJobStatus(listcriteria)
            If jobstatusrsp.error Then
                MsgBox("Error code: " & jobstatusrsp.errorCode.ToString & " Summary: " & jobstatusrsp.errorSummary.ToString & " Detail: " & listcriteria.jobId & " " & clientFolder & " " & jobstatusrsp.errorDetails.ToString)
            Else
                Dim ar As DorteMex.DorteMex.job() = jobstatusrsp.jobs
                For Each job As DorteMex.DorteMex.job In ar
                    If job.status <> DorteMex.DorteMex.jobStatusType.Submitted Then
                        If job.status = DorteMex.DorteMex.jobStatusType.Failed Then
                            MsgBox("There was a problem with the document submitted for " & job.clientName & ". They will need to be rescanned and sent again.  No tokens were used for this job.", MsgBoxStyle.Critical, "Job Failed")
                        End If
                        'Update the GW file here.
                        If My.Computer.FileSystem.FileExists(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG") Then
                            Dim lines() As String = System.IO.File.ReadAllLines(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG")
                            Dim t1() As String
                            For i As Integer = 0 To lines.GetUpperBound(0)
                                t1 = Split(lines(i), "><")
                                ' Only the status field (2) is replaced; the other fields stay as
                                ' they were.
                                If t1(0).Trim = job.id.Trim Then
                                    t1(2) = job.status.ToString
                                    lines(i) = Join(t1, "><")
                                End If
                            Next
                            System.IO.File.WriteAllLines(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG", lines)
                        End If
                        jobupdated = True
                    End If
                Next
            End If
        Next
        e.Result = jobupdated
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Reading e.Result rethrows if DoWork failed.
        If e.Error Is Nothing AndAlso CBool(e.Result) Then LoadListView()
    End Sub

    Private Sub RefreshBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshBTN.Click

        ' previously called getGWStatusNow
        Dim pendingList As New ArrayList

        For Each lvwItm As ListViewItem In JobsLVW.Items
            ' Refresh also rechecks Submitted jobs, while the load only checks Pending ones.
            If lvwItm.SubItems(2).Text = "Pending" Or lvwItm.SubItems(2).Text = "Submitted" Then
                pendingList.Add(lvwItm.SubItems(0).Text & "|" & lvwItm.SubItems(1).Text)
            End If
        Next
        'Previously in GetGWStatusNow
        If Not BackgroundWorker1.IsBusy Then
            BackgroundWorker1.RunWorkerAsync(pendingList)
        End If
        ' Hiding and showing the list forces a repaint. The 50 ms sleep blocks the UI thread.
        JobsLVW.Visible = False
        System.Threading.Thread.Sleep(50)
        JobsLVW.Visible = True
    End Sub

    Private Sub DownloadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadBTN.Click
        ' Downloads all the items that are checked and status = completed
        ' Check to be sure at least one is checked and completed
        Dim completeBOO As Boolean = False
        For Each lvwItem As ListViewItem In JobsLVW.CheckedItems
            If lvwItem.SubItems(2).Text.ToUpper = "COMPLETED" Then
                completeBOO = True
            End If
        Next
        If completeBOO = False Then
            MsgBox("You must check at least one job to download.", MsgBoxStyle.Information, "No Jobs Selected")
        Else
            ' Call the Datafile Download with one argument, checked items

            Dim lvItmArray(-1) As ListViewItem
            For Each lvItm As ListViewItem In JobsLVW.Items
                If lvItm.StateImageIndex = 1 Then
                    ' The array starts empty (upper bound -1) and grows by one per matching row.
                    ReDim Preserve lvItmArray(lvItmArray.GetUpperBound(0) + 1)
                    lvItmArray(lvItmArray.GetUpperBound(0)) = lvItm
                End If
            Next
            Dim downloadForm As New GWDownload(lvItmArray, login, pw)
            downloadForm.ShowDialog()
            Dim loopHit As Boolean = False
            ' Each entry is "jobId|downloadPath". The matching GW.CFG line gets status Downloaded,
            ' field 4 today's date and field 6 the path, so it needs at least seven fields. The
            ' file is rewritten once per entry.
            For Each downloadedItem As String In downloadForm.downloaded
                ' find the item in the GW.cfg file - replace the status, completed date and path in the GW.CFG file.
                If My.Computer.FileSystem.FileExists(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG") Then
                    Dim lines() As String = System.IO.File.ReadAllLines(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG")
                    Dim t1() As String
                    For i As Integer = 0 To lines.GetUpperBound(0)
                        t1 = Split(lines(i), "><")
                        If t1(0).Trim = downloadedItem.Split("|"c)(0).Trim Then
                            t1(2) = "Downloaded"
                            t1(4) = Date.Now.Date.ToString
                            t1(6) = downloadedItem.Split("|"c)(1).Trim
                            lines(i) = Join(t1, "><")
                        End If
                    Next
                    System.IO.File.WriteAllLines(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG", lines)
                End If
                loopHit = True
            Next
            If loopHit Then LoadListView()
        End If

    End Sub

    ''' <summary>
    ''' Uses selected rows, not checked ones. The menu opens only when the first selected row is
    ''' Downloaded.
    ''' </summary>
    Private Sub RedownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedownloadToolStripMenuItem.Click
        ' Right click Download
        Dim lvItmArray(-1) As ListViewItem
        For Each lvItm As ListViewItem In JobsLVW.Items
            If lvItm.Selected = True Then
                ReDim Preserve lvItmArray(lvItmArray.GetUpperBound(0) + 1)
                lvItmArray(lvItmArray.GetUpperBound(0)) = lvItm
            End If
        Next
        Dim downloadForm As New GWDownload(lvItmArray, login, pw)
        downloadForm.ShowDialog()
        Dim loopHit As Boolean = False
        For Each downloadedItem As String In downloadForm.downloaded
            ' find the item in the GW.cfg file - replace the status, completed date and path in the GW.CFG file.
            If My.Computer.FileSystem.FileExists(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG") Then
                Dim lines() As String = System.IO.File.ReadAllLines(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG")
                Dim t1() As String
                For i As Integer = 0 To lines.GetUpperBound(0)
                    t1 = Split(lines(i), "><")
                    If t1(0).Trim = downloadedItem.Split("|"c)(0).Trim Then
                        t1(2) = "Downloaded"
                        t1(4) = Date.Now.Date.ToString
                        t1(6) = downloadedItem.Split("|"c)(1)
                        lines(i) = Join(t1, "><")
                    End If
                Next
                System.IO.File.WriteAllLines(DDM.dbfPath.TrimEnd("\"c) & "\GW.CFG", lines)
            End If
            loopHit = True
        Next
        If loopHit Then LoadListView()
    End Sub

    Private Sub ReDownloadStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ReDownloadStrip.Opening
        If JobsLVW.SelectedItems.Count = 0 Then
            e.Cancel = True
        Else
            If JobsLVW.SelectedItems(0).SubItems(2).Text.ToUpper <> "DOWNLOADED" Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub JobsLVW_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles JobsLVW.ItemSelectionChanged
        If e.IsSelected = True Then
            ' Selecting a row also checks it, which fires ItemChecked and reapplies the marker.
            e.Item.Checked = True
        End If
    End Sub

    Private Sub DortemexStatus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is True, so the form sees Ctrl+F2 before the focused control does.
        If e.KeyCode = Keys.F2 And e.Control = True Then
            RebuildGWFile()
        End If
    End Sub

    Private Sub getLoginInfo()

        ' Go get the Account Number and password for Dortemex
        ' Download the GW.cfg file and place in C:\DorteMex directory.

        Dim wso As GWAuthorize.WsOutput
        Try
            Dim gw As New GWAuthorize.DorteMexAuthorizeServiceClient
            ' Val gives 0 for an account number that is not numeric.
            wso = gw.GetGWAuthData(CInt(Val(DDM.acctNum)), DDM.BBSPass, "XML")
        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            ' On a connection failure login and pw stay unset and the form stays open.
            Exit Sub
        End Try


        If CDbl(wso.Status.Code) = 0 Then
            login = wso.GWAuthData.UserID
            pw = wso.GWAuthData.Password
        Else
            MsgBox("An error occured.  " + wso.Status.Message + "  If you have setup your account with DorteMex at support.fabrikam.example, please go to Setup>ERO in Fabrikam and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            ' A non-zero status closes the form.
            Me.Close()
        End If

    End Sub

#End Region

    Private Sub Dortemex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set first so client selections made after loading are handled.
        Me.handleChange = True

        'Used to be getGWActivationStatus
        'Downloads, decrypts and parses the GW info and gets account number and password
        'Should be called Once
        getLoginInfo()

        'Moved from getGWJobStatus
        'Get job file 
        'Parse job statuses and create GWDownload ties to Download path:
        LoadListView()

        'Previously called asynchronously and reloaded ListView
        'Get Token status 
        GetTokens()
        edited = False

        Dim pendingList As New ArrayList

        For Each lvItm As ListViewItem In Me.JobsLVW.Items
            If lvItm.SubItems(2).Text = "Pending" Then
                pendingList.Add(lvItm.SubItems(0).Text & "|" & lvItm.SubItems(1).Text)
            End If
        Next
        If Not BackgroundWorker1.IsBusy Then
            BackgroundWorker1.RunWorkerAsync(pendingList)
        End If

        '--------------------------------------------
        ' GetSavedJobs
        '

        'Fill the combobox with clients with past SSN folders and notes.
        ' ComboBoxItem contains SSN, name and path     
        BackgroundWorker2.RunWorkerAsync()

    End Sub

#Region "Tokens & Jobs Screen"

    Private Sub GetTokens()
        Dim pc As New DorteMex.DorteMex.PrimaryServicesClient()
        pc.ClientCredentials.UserName.UserName = login
        pc.ClientCredentials.UserName.Password = pw

        Dim tokenInventoryRsp As DorteMex.DorteMex.tokenInventoryRsp
        Try
            tokenInventoryRsp = pc.getTokenInfo()
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End Try

        If tokenInventoryRsp.error = True Then MsgBox(tokenInventoryRsp.errorDetails) : Exit Sub
        Dim ti As DorteMex.DorteMex.tokenInventory = tokenInventoryRsp.tokenInventory
        Me.TokensAvailableLBL.Text = ti.balance.ToString
        TokensLeftLBL.Text = ti.balance.ToString
        Me.TokensTotalLBL.Text = ti.bought.ToString
        Me.TokensBoughtLBL.Text = ti.bought.ToString
        ' Used counts tokens spent plus tokens on hold. For example, spent 5 and on hold 2 shows
        ' 7.
        Me.TokensUsedLBL.Text = CStr(ti.spent + ti.onHold)
        Me.TokensUsedLBL2.Text = CStr(ti.spent + ti.onHold)

    End Sub

    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim dataRoot As String = DDM.dataPath
        If dataRoot.Contains("#") Then
            ' A data path ending in "#" is reduced to a plain folder. For example, "X:\DATA#\"
            ' becomes "X:\DATA".
            dataRoot = dataRoot.TrimEnd("\"c)
            dataRoot = dataRoot.TrimEnd("#"c)
        End If
        ' Substring(2) drops the first two characters, so a four-character tax year gives its last
        ' two digits.
        Dim NdxFilename As String = DDM.dbfPath & "\name" & DDM.taxYear.Substring(2) & ".ndx"
        Dim ssnfromdisk As Long

        Dim GWItm As WhichClientCMBItem
        'path in path is converted to a number to simply folder structure
        If My.Computer.FileSystem.FileExists(NdxFilename) Then

            Dim fs As FileStream = Nothing

            Dim tempID As String = ""
            Dim ssn As String

            Try

                fs = New FileStream(NdxFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim br As New BinaryReader(fs)
                ' Each index record is read as 50 chars of last name, 1 filing-status char, a
                ' 4-byte UInt32 id, 50 chars of street and 22 trailing chars. With single-byte
                ' characters that is 50+1+4+50+22 = 127 bytes per record. The field order must
                ' match the file exactly, or every later record is misread.
                Dim partialstr As Char() = New Char(49) {}
                Dim streetChars As Char() = New Char(49) {}
                Dim trailerChars As Char() = New Char(21) {}
                Dim lastName As String
                Dim street As String
                Dim filingStatus As Char
                Dim clientPath As String
                ' The loop has no exit condition of its own. It ends when ReadChars or ReadUInt32
                ' hits end of file and throws EndOfStreamException, which is swallowed below along
                ' with any other error.
                Do While (True)
                    partialstr = br.ReadChars(50) ' take the 50 character elements (7) ;;lastname
                    lastName = New String(partialstr)
                    filingStatus = br.ReadChar ' Take the 1st character (8th element) ;; filing status
                    ssnfromdisk = br.ReadUInt32 ' Take the next 8 Characters (9-16)  ; id Num
                    streetChars = br.ReadChars(50) 'Take the next 50 characters (17-68)  ;; street
                    street = New String(streetChars)
                    trailerChars = br.ReadChars(22) 'Take the last 22 characters DND -5
                    ssn = GWDownload.encryptSSN(ssnfromdisk.ToString)
                    If DDM.intOrExt = False Then 'Internal
                        ' The id is padded to nine digits and its last digit picks the subfolder.
                        ' For example, 12345 becomes "000012345", so the path is
                        ' dataRoot\5\<encSSN>\documents.
                        clientPath = dataRoot.TrimEnd("\"c) & "\" & ssnfromdisk.ToString("000000000").Last & "\" & ssn & "\documents"
                    Else
                        clientPath = EDMMGR(ssnfromdisk.ToString)
                    End If

                    ' Only clients whose documents folder already exists are offered in the
                    ' combobox.
                    If My.Computer.FileSystem.DirectoryExists(clientPath) Then

                        ' Substring(5) of the padded id keeps its last four digits, so 12345 is
                        ' shown as "LASTNAME (2345)". The name is trimmed because it was read as a
                        ' fixed 50-char field.
                        GWItm = New WhichClientCMBItem(lastName.Trim & " (" & ssnfromdisk.ToString("000000000").Substring(5) & ")", clientPath, ssn)
                        ' The combobox can only be touched on the UI thread, so items are passed
                        ' through ReportProgress. Code 1 means a client item and code 2 means a
                        ' saved job. This needs WorkerReportsProgress, which the designer sets to
                        ' True.
                        BackgroundWorker2.ReportProgress(1, GWItm)


                    End If
                Loop

            Catch ex As EndOfStreamException

            Catch ex As Exception

            Finally
                If fs IsNot Nothing Then fs.Close()
            End Try
        End If

        ' Saved jobs are reported after all clients, so getNameFromSSN can find each client's name
        ' when AddJobtoListview builds the row.
        For Each fn As String In My.Computer.FileSystem.GetFiles(DDM.dbfPath.TrimEnd("\"c) & "\DorteMex")
            fn = Path.GetFileName(fn)
            Dim gw As New GWJobToSend(fn)
            BackgroundWorker2.ReportProgress(2, gw)
        Next
    End Sub

    ''' <summary>
    ''' ProgressPercentage is used as a message kind here, not as a percentage.
    ''' </summary>
    Private Sub BackgroundWorker2_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
        If e.ProgressPercentage = 1 Then
            WhichClientCMB.Items.Add(e.UserState)
        ElseIf e.ProgressPercentage = 2 Then
            AddJobtoListview(DirectCast(e.UserState, GWJobToSend))
        End If
    End Sub

#End Region

End Class
