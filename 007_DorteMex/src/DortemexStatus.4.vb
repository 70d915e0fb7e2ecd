' Tracks submitted document jobs against a remote job service and keeps a local pipe-free config
' file, GW.CFG, in step with what the service reports and what the user downloads. A refresh
' collects the pending and submitted jobs from the list view and passes them to BackgroundWorker1.
' That worker logs in, triggers the token display through a progress report, then writes each
' finished job's status into GW.CFG; the list is reloaded only when something changed.
' BackgroundWorker2 reads a binary name index to fill the client picker and lists saved job files
' not yet marked as sent. The download and redownload paths hand the chosen list items to
' GWDownload, then mark each returned job Downloaded in GW.CFG.
Imports System.IO

Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    Private Sub CheckGWStatus(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork


        ' Fills login, pw and gwLite, which every service client created below depends on, so it
        ' must run before the status loop.
        getLoginInfo()
        Application.DoEvents()
        ' A value of 101 is above any normal percentage and is handled in ProgressChanged as the
        ' signal to refresh the token labels on the form's thread.
        BackgroundWorker1.ReportProgress(101)

        ' Becomes True when at least one job has left the Submitted state, which tells
        ' RunWorkerCompleted to reload the list.
        Dim retval As Boolean = False

        Dim res As DorteMex.jobStatusQueryRsp
        Dim pcGW As New DorteMex.PrimaryServicesClient()
        pcGW.ClientCredentials.UserName.UserName = login
        pcGW.ClientCredentials.UserName.Password = pw
        Dim JF As String
        Dim JID As String
        Dim q As DorteMex.jobQueryCriteria

        ' Each argument entry is "jobId|clientName", as built in RefreshBTN_Click. For example
        ' "12345|Smith" gives q.jobId "12345" and JF "Smith".
        For Each item In e.Argument
            q = New DorteMex.jobQueryCriteria
            JID = item
            JF = JID.Split("|"c)(1)
            q.jobId = JID.Split("|"c)(0)
            Try
                ' A failed call skips just this job, so one unreachable job does not stop the
                ' others from being checked.
                res = pcGW.getJobStatus(q)
            Catch ex As Exception
                Continue For
            End Try

            If res.error Then
                MsgBox("Error code: " & res.errorCode.ToString & " Summary: " & res.errorSummary.ToString & " Detail: " & q.jobId & " " & JF & " " & res.errorDetails.ToString)
            Else
                For Each job In res.jobs
                    ' Submitted jobs are left alone. Any other status, Failed included, is written
                    ' to GW.CFG and counts as a change.
                    If job.status <> DorteMex.jobStatusType.Submitted Then
                        If job.status = DorteMex.jobStatusType.Failed Then
                            MsgBox("There was a problem with the document submitted for " & job.clientName & ". They will need to be rescanned and sent again.  No tokens were used for this job.", MsgBoxStyle.Critical, "Job Failed")
                        End If
                        If My.Computer.FileSystem.FileExists(Path.Combine(dbfPath, "GW.CFG")) Then
                            Dim cfgLines() As String = IO.File.ReadAllLines(Path.Combine(dbfPath, "GW.CFG"))
                            For i As Integer = 0 To cfgLines.GetUpperBound(0)
                                ' GW.CFG lines are fields joined by "><": field 0 is the job id
                                ' and field 2 the status. A line whose id matches needs at least
                                ' three fields.
                                Dim parts() As String = Strings.Split(cfgLines(i), "><")
                                If parts(0).Trim = job.id.Trim Then
                                    parts(2) = job.status.ToString()
                                    cfgLines(i) = Strings.Join(parts, "><")
                                End If
                            Next
                            ' The whole file is rewritten once per finished job, after all of its
                            ' matching lines have been updated in memory.
                            IO.File.WriteAllLines(Path.Combine(dbfPath, "GW.CFG"), cfgLines)
                        End If
                        retval = True

                    End If
                Next
            End If
        Next
        ' Read by backgroundWorker1_RunWorkerCompleted to decide whether to call LoadListView.
        e.Result = retval

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' Only the 101 signal sent after login is handled here, so GetTokens runs on the form's
        ' thread where it can set label text.
        If e.ProgressPercentage = 101 Then
            GetTokens()
        End If
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' The LitePanel is shown or hidden on every completion, using the gwLite flag set during
        ' login.
        If e.Result Then LoadListView()
        If gwLite Then LitePanel.Visible = True Else LitePanel.Visible = False
    End Sub

    Private Sub RefreshBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshBTN.Click
        Dim ja As New ArrayList
        For Each itm As ListViewItem In JobsLVW.Items
            ' Only jobs the service may still change are queried. Column 0 and column 1 are joined
            ' with "|" in the form that CheckGWStatus splits again.
            If itm.SubItems(2).Text = "Pending" Or itm.SubItems(2).Text = "Submitted" Then ja.Add(itm.SubItems(0).Text & "|" & itm.SubItems(1).Text)
        Next

        ' While a check is already running, this click does not start another one, and the
        ' collected list is dropped.
        If Not BackgroundWorker1.IsBusy Then

            BackgroundWorker1.RunWorkerAsync(ja)
        End If

        ' The list view is hidden and shown again after a 50 ms pause on the form's thread.
        JobsLVW.Visible = False
        System.Threading.Thread.Sleep(50)
        JobsLVW.Visible = True

    End Sub

    ''' <summary>
    ''' The check below only needs one checked Completed job. Every checked item is passed on unless
    ''' it carries state image 2, the mark of a job that is not Completed.
    ''' </summary>
    Private Sub DownloadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadBTN.Click
        Dim DLX As GWDownload
        Dim ct As Boolean = False
        For Each item As ListViewItem In JobsLVW.CheckedItems
            ' The comparison ignores case, so "Completed" and "COMPLETED" both count.
            If item.SubItems(2).Text.ToUpper = "COMPLETED" Then ct = True
        Next

        If ct = False Then
            MsgBox("You must check at least one job to download.", MsgBoxStyle.Information, "No Jobs Selected")
            Exit Sub
        End If

        ' Starts empty with upper bound -1, so the first ReDim Preserve below gives one slot at
        ' index 0, the next gives two, and so on.
        Dim done() As ListViewItem = {}

        For Each item As ListViewItem In JobsLVW.Items
            If item.Checked AndAlso item.StateImageIndex <> 2 Then
                ReDim Preserve done(done.GetUpperBound(0) + 1)
                done(done.GetUpperBound(0)) = item
            End If
        Next

        DLX = New GWDownload(done, login, pw)

        ' Modal, so DLX.downloaded is complete when the loop below reads it.
        DLX.ShowDialog()
        Dim anyDownloaded As Boolean = False
        ' Each entry is "jobId|value". The id finds the GW.CFG line, and the trimmed text after
        ' the pipe goes into field 6.
        For Each d As String In DLX.downloaded
            If My.Computer.FileSystem.FileExists(Path.Combine(dbfPath, "GW.CFG")) Then
                Dim cfgLines() As String = IO.File.ReadAllLines(Path.Combine(dbfPath, "GW.CFG"))
                For i As Integer = 0 To cfgLines.GetUpperBound(0)
                    Dim parts() As String = Strings.Split(cfgLines(i), "><")
                    ' Matched lines need at least seven fields, because fields 2, 4 and 6 are
                    ' overwritten.
                    If parts(0).Trim = d.Split("|"c)(0).Trim Then
                        parts(2) = "Downloaded"
                        ' Today's date with a midnight time, formatted in the current culture.
                        parts(4) = Date.Now.Date.ToString
                        parts(6) = d.Split("|"c)(1).Trim
                        cfgLines(i) = Strings.Join(parts, "><")
                    End If
                Next

                IO.File.WriteAllLines(Path.Combine(dbfPath, "GW.CFG"), cfgLines)
            End If
            anyDownloaded = True
        Next
        ' Reloads only when GWDownload reported at least one job, even if GW.CFG was missing.
        If anyDownloaded Then LoadListView()

    End Sub

    Private Sub RedownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedownloadToolStripMenuItem.Click
        ' Takes every selected item. The context menu only opens when the first selected item is
        ' Downloaded, so this path fetches jobs again.
        Dim done() As ListViewItem = {}

        For Each item As ListViewItem In JobsLVW.Items
            If item.Selected Then
                ReDim Preserve done(done.GetUpperBound(0) + 1)
                done(done.GetUpperBound(0)) = item
            End If
        Next

        Dim DLX As New GWDownload(done, login, pw)

        DLX.ShowDialog()
        Dim anyDownloaded As Boolean = False
        For Each d As String In DLX.downloaded
            If My.Computer.FileSystem.FileExists(Path.Combine(dbfPath, "GW.CFG")) Then
                Dim cfgLines() As String = IO.File.ReadAllLines(Path.Combine(dbfPath, "GW.CFG"))
                For i As Integer = 0 To cfgLines.GetUpperBound(0)
                    Dim parts() As String = Strings.Split(cfgLines(i), "><")
                    If parts(0).Trim = d.Split("|"c)(0).Trim Then
                        parts(2) = "Downloaded"
                        parts(4) = Date.Now.Date.ToString
                        ' Unlike DownloadBTN_Click, the text after the pipe is stored without
                        ' trimming.
                        parts(6) = d.Split("|"c)(1)
                        cfgLines(i) = Strings.Join(parts, "><")
                    End If
                Next
                IO.File.WriteAllLines(Path.Combine(dbfPath, "GW.CFG"), cfgLines)
            End If
            anyDownloaded = True
        Next
        If anyDownloaded Then LoadListView()
    End Sub

    Private Sub ReDownloadStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ReDownloadStrip.Opening
        ' Cancelling with nothing selected keeps the menu from opening on empty space.
        If JobsLVW.SelectedItems.Count = 0 Then
            e.Cancel = True
            Exit Sub
        End If
        ' Only the first selected item is tested, case-insensitively, against "DOWNLOADED".
        If JobsLVW.SelectedItems(0).SubItems(2).Text.ToUpper = "DOWNLOADED" Then
            'continue
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub JobsLVW_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles JobsLVW.ItemSelectionChanged
        ' Selecting an item also checks it, so selected jobs join DownloadBTN_Click's checked set.
        ' Deselecting leaves the check in place.
        If e.IsSelected Then
            e.Item.Checked = True
        End If
    End Sub

    Private Sub DortemexStatus_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


        ' Ctrl+F2 starts RebuildGWFile.
        If e.KeyCode = Keys.F2 And e.Control Then

            Me.RebuildGWFile()

        End If

    End Sub

    Private Sub getLoginInfo()

        Dim ACTresp As GWAuthorize.WsOutput
        Try

            Dim GWAuth As New GWAuthorize.DorteMexAuthorizeServiceClient
            ' Val turns the account number text into a number. Text that does not start with
            ' digits gives 0.
            ACTresp = GWAuth.GetGWAuthData(Val(acctNum), BBSPass, "XML")

        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your network connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            ' On a connection failure, login and pw keep whatever values they held before.
            Exit Sub
        End Try

        ' Status code 0 is success. Any other code shows the server's message and closes the form.
        If ACTresp.Status.Code = 0 Then
            gwLite = ACTresp.GWAuthData.GWLite
            login = ACTresp.GWAuthData.UserID
            pw = ACTresp.GWAuthData.Password
        Else
            MsgBox("An error occured.  " & ACTresp.Status.Message & "  If you have setup your account with DorteMex at support.taxvendor.example, please go to Setup>ERO in the Ledgerline Tax Software and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            ' Called from the worker's thread, so the close is marshalled to the form's thread.
            Me.Invoke(New MethodInvoker(AddressOf Me.Close))
        End If


    End Sub

    Private Sub GetTokens()


        Dim pcGW As New DorteMex.PrimaryServicesClient()
        pcGW.ClientCredentials.UserName.UserName = login
        pcGW.ClientCredentials.UserName.Password = pw
        Dim gwToks As DorteMex.tokenInventoryRsp
        Dim toks As DorteMex.tokenInventory


        ' Waiting on Result blocks the calling thread until the call returns. A failure arrives
        ' wrapped in an AggregateException, which the Catch below still handles.
        Try


            ' Under Mono a WCF call made on the form's thread can post part of its work back to
            ' that thread, which waits for the call: it would hang. It runs on a pool thread.
            gwToks = Threading.Tasks.Task.Run(Function() pcGW.getTokenInfo).Result
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            Exit Sub


        End Try


        'got here. get tokens
        If gwToks.error Then
            ' A service-reported error leaves the labels unchanged.
            MsgBox(gwToks.errorDetails)
            Exit Sub
        End If
        toks = gwToks.tokenInventory
        TokensAvailableLBL.Text = toks.balance.ToString
        TokensLeftLBL.Text = toks.balance.ToString
        TokensTotalLBL.Text = toks.bought.ToString
        TokensBoughtLBL.Text = toks.bought.ToString
        ' Spent and on-hold tokens are counted together as used. For example, 3 spent and 2 on
        ' hold shows 5.
        TokensUsedLBL.Text = (toks.spent + toks.onHold).ToString
        TokensUsedLBL2.Text = (toks.spent + toks.onHold).ToString
    End Sub

    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim root As String = dataPath
        ' A dataPath containing "#" loses trailing backslashes and then trailing "#" marks, so
        ' "D:\Data#\" becomes "D:\Data".
        If root.Contains("#") Then
            root = root.TrimEnd("\"c)
            root = root.TrimEnd("#"c)
        End If

        Dim indexPath As String = Path.Combine(dbfPath, "name14.ndx")


        If My.Computer.FileSystem.FileExists(indexPath) Then
            Dim fs As FileStream = Nothing
            Dim outString As String = ""

            Try
                ' FileShare.ReadWrite lets the index be read while another program has it open for
                ' writing.
                fs = New FileStream(indexPath,
                                    FileMode.Open,
                                    FileAccess.Read,
                                    FileShare.ReadWrite)

                Dim r As BinaryReader = New BinaryReader(fs)

                Dim name(49) As Char
                Dim ssn As Long
                Dim client(49) As Char
                Dim stuff(21) As Char

                Dim fname As String
                Dim nameres As String
                Dim xssn As String
                Dim tran As Char
                Dim cName As String
                Dim y As WhichClientCMBItem

                ' Reads fixed-size records until the stream ends. Each record is 50 chars of name,
                ' one char, a UInt32 id, 50 chars of client text and 22 skipped chars. The
                ' EndOfStreamException at the end is the normal way out of the loop.
                Do While True
                    name = r.ReadChars(50)
                    nameres = New String(name)
                    tran = r.ReadChar
                    ssn = r.ReadUInt32
                    client = r.ReadChars(50)
                    cName = New String(client)
                    stuff = r.ReadChars(22)
                    xssn = GWDownload.encryptSSN(ssn.ToString)
                    ' The id is padded to nine digits, and its last digit picks a subfolder. For
                    ' example, 12345 becomes "000012345", giving root\5\<xssn>\documents. When
                    ' intOrExt is True, no folder path is kept.
                    If Not intOrExt Then fname = Path.Combine(root, ssn.ToString("000000000").Last, xssn, "documents") Else fname = Nothing

                    ' A rooted path without a drive gets the first two characters of exeDir, such
                    ' as "C:", put in front of it.
                    If fname IsNot Nothing AndAlso fname.StartsWith("\") Then fname = DortemexStatus.exeDir.Substring(0, 2) & fname
                    ' The display text ends with the last four padded digits:
                    ' "000012345".Substring(5) is "2345".
                    y = New WhichClientCMBItem(nameres.Trim & " (" & ssn.ToString("000000000").Substring(5) & ")", fname, xssn)

                    ' Items are added to the combo box in ProgressChanged, on the form's thread,
                    ' because code inside DoWork must not touch the controls.
                    BackgroundWorker2.ReportProgress(1, y)

                Loop
            Catch ex As EndOfStreamException
                'Do Nothing
            Catch ex As Exception
                'Do Nothing

            Finally
                If fs IsNot Nothing Then fs.Close()
            End Try

        Else

            MsgBox("The Tax software has not been setup yet.  Please go into the tax software and choose, Tools>Repair Index Files.  Choose Repair All, and then Replace Current Index.", MsgBoxStyle.Critical, "Setup Error")
            ' The worker's thread does not own the form: it is closed on the form's own thread.
            Me.Invoke(New MethodInvoker(AddressOf Me.Close))
            Exit Sub
        End If

        'load sent files
        Dim nxt As String
        ' Files in the DorteMex folder are saved jobs. Names starting with "SENT" (any case) are
        ' already submitted and are skipped.
        For Each nxt In My.Computer.FileSystem.GetFiles(Path.Combine(dbfPath, "DorteMex"))
            nxt = Path.GetFileName(nxt)
            If Not nxt.ToUpper.StartsWith("SENT") Then
                Dim test As New GWJobToSend(nxt)
                BackgroundWorker2.ReportProgress(2, test)
            End If

        Next

    End Sub

    Private Sub BackgroundWorker2_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
        If e.ProgressPercentage = 1 Then
            ' Code 1 carries a client entry for the picker, and code 2 carries a saved job for
            ' SavedJobsLVW.
            WhichClientCMB.Items.Add(e.UserState)
        ElseIf e.ProgressPercentage = 2 Then
            AddJobtoListview(e.UserState)
        End If
    End Sub

    Private Sub ClearJobScreen(ByVal JobExists As Boolean)
        ' saveNow is False while the job controls are reset and is set back to True once they are
        ' clear.
        saveNow = False

        TradesCHK.Checked = False
        PopulateCHK.Checked = False
        FilestosubmitLBX.Items.Clear()

        EmailCHK.Checked = False
        EmailTXT.Text = ""
        saveNow = True


    End Sub

    Private Sub SavedJobsLVW_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SavedJobsLVW.DoubleClick
        If SavedJobsLVW.SelectedItems.Count <> 1 Then Exit Sub


        ' FindString matches the first entry whose text starts with column 1's text. When nothing
        ' matches, it returns -1, and the combo box selection is cleared.
        WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(SavedJobsLVW.SelectedItems(0).SubItems(1).Text)

    End Sub

    Private Sub LoadJobCNTXT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadJobCNTXT.Click
        If SavedJobsLVW.SelectedItems.Count <> 1 Then Exit Sub

        WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(SavedJobsLVW.SelectedItems(0).SubItems(1).Text)
    End Sub

    Private Sub RemoveJobCNTXT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveJobCNTXT.Click
        ' The selected item's Name is used as the file-name prefix of the saved job to delete.
        If SavedJobsLVW.SelectedItems.Count <> 1 Then Exit Sub

        RemoveSavedJob(SavedJobsLVW.SelectedItems(0).Name)

    End Sub

    Private Sub renameSentJob(ByVal encSSN As String)
        SavedJobsLVW.Items.Clear()

        Dim FLN As String

        Dim sentStamp As String
        Dim savedJobName As String
        Dim FIL As String
        Try
            ' Takes the first top-level file whose name starts with encSSN. When none exists, the
            ' index throws and the Catch leaves everything unchanged.
            FLN = My.Computer.FileSystem.GetFiles(Path.Combine(dbfPath, "DorteMex"), FileIO.SearchOption.SearchTopLevelOnly, encSSN & "*")(0)
            savedJobName = System.IO.Path.GetFileName(FLN)
            sentStamp = Date.Now.ToString("MdyyHmm")

            sentStamp = sentStamp.Replace("/", "-")
            ' The "SENT" prefix plus a time stamp hides the file from every saved-job listing
            ' here, since those skip names starting with "SENT".
            My.Computer.FileSystem.RenameFile(FLN, "SENT" & sentStamp & savedJobName)
        Catch ex As Exception
            'do nothing
        End Try

        ClearJobScreen(False)
        Dim jobFileName As String
        ' loaded existing jobs

        For Each fil In My.Computer.FileSystem.GetFiles(Path.Combine(dbfPath, "DorteMex"))
            jobFileName = IO.Path.GetFileName(fil)

            If Not jobFileName.ToUpper.StartsWith("SENT") Then
                Dim test As New GWJobToSend(jobFileName)
                AddJobtoListview(test)
            End If

        Next
        ' The list is rebuilt from disk, and then the current client's saved job, if any, is
        ' loaded again.
        If Not IsNothing(WhichClientCMB.SelectedItem) Then LoadSavedJob(WhichClientCMB.SelectedItem)
    End Sub

    Private Sub RemoveSavedJob(ByVal encSSN As String)
        SavedJobsLVW.Items.Clear()

        Try
            Dim FLN As String
            FLN = My.Computer.FileSystem.GetFiles(Path.Combine(dbfPath, "DorteMex"), FileIO.SearchOption.SearchTopLevelOnly, encSSN & "*")(0)

            ' Deletes only the first file matching the prefix. Other files with the same prefix
            ' stay and show up again in the rebuilt list.
            My.Computer.FileSystem.DeleteFile(FLN)
        Catch ex As Exception
            encSSN = encSSN
            'do nothing

        End Try
        FilestosubmitLBX.Items.Clear()

        ' loaded existing jobs
        Dim jobFileName As String
        ' Rebuilds SavedJobsLVW from the folder, so the deleted job drops out and the rest
        ' reappear.
        For Each fil In My.Computer.FileSystem.GetFiles(Path.Combine(dbfPath, "DorteMex"))
            jobFileName = IO.Path.GetFileName(fil)

            If Not jobFileName.ToUpper.StartsWith("SENT") Then
                Dim test As New GWJobToSend(jobFileName)
                AddJobtoListview(test)
            End If

        Next

    End Sub

End Class
