' Shows the user's document jobs as a checkable list read from the GW.CFG file under DDM.dataPath,
' and keeps that file in step with a remote job service. On load the form reads an account number
' and password from an INI file and trades them with an authorization service for the login and pw
' credentials. Every later service call uses those credentials. The form then fills the list,
' shows token counts and starts a background status check of Pending jobs. Status checks,
' downloads and the Ctrl+F2 rebuild all rewrite GW.CFG, and the list is then reloaded from that
' file rather than edited in place.
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports DorteMex.DorteMex

Public Class DortemexStatus

#Region "Variables"
    ''' <summary>
    ''' Raw lines of GW.CFG from the last LoadListView call.
    ''' </summary>
    Private gwJobs() As String
    ''' <summary>
    ''' Service user ID returned by the authorization service in the load handler, used by every
    ''' PrimaryServicesClient and by GWDownload.
    ''' </summary>
    Private login As String
    ''' <summary>
    ''' Service password paired with login; it stays unset if authorization fails.
    ''' </summary>
    Private pw As String

#End Region

#Region "API"
    ''' <summary>
    ''' Win32 INI reader: copies the value of a key in a section into the StringBuilder, up to nSize
    ''' characters, or the default when the key is absent.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, _
ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As Text.StringBuilder, _
ByVal nSize As Integer, ByVal lpFileName As String) As Integer
#End Region

    Private Sub DortemexStatus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+F2 is the only way to reach the rebuild, since no button calls it.
        If e.KeyCode = Keys.F2 And e.Control = True Then
            RebuildGWFile()
        End If
    End Sub

    Private Sub Dortemex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim retStr As String
        Dim uId As String
        Dim pass As String
        Dim sb As New Text.StringBuilder(512)

        retStr = ""

        ' The StringBuilder is reused for both keys; each call overwrites its contents, so the PWD
        ' read does not see the ACCT value.
        GetPrivateProfileString("PatchManager", "ACCT", retStr, sb, sb.Capacity, DDM.exeDir & "\" & "PtchMgr12" & ".INI")
        If sb.ToString.Trim = "" Then
            uId = ""
        Else
            uId = sb.ToString.Trim
        End If

        retStr = ""
        GetPrivateProfileString("PatchManager", "PWD", retStr, sb, sb.Capacity, DDM.exeDir & "\" & "PtchMgr12" & ".INI")
        If sb.ToString.Trim = "" Then
            pass = ""
        Else
            ' The stored password is passed through DorteMexBatch.Encode here and encoded again
            ' before being sent.
            pass = DorteMexBatch.Encode(sb.ToString.Trim)
        End If

        ' Val turns a non-numeric account into 0, so an account such as "abc" is rejected here
        ' just like a missing one.
        If pass = "" Or uId = "" Or Val(uId) = 0 Then
            MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If

        Dim authClient As GWAuthorize.DorteMexAuthorizeServiceClient
        Dim wsOut As GWAuthorize.WsOutput
        Dim gwPassCkec As String = pass
        Dim gwacctno As String = uId

        Try
            authClient = New GWAuthorize.DorteMexAuthorizeServiceClient()
            ' This pw is a local scoped to the Try block and shadows the field; the field is only
            ' set from the service reply further down.
            Dim pw As String = DorteMexBatch.Encode(gwPassCkec)
            ' The account number goes to the service as a number via Val, and the reply is
            ' requested as XML.
            wsOut = authClient.GetGWAuthData(Val(gwacctno), pw, "XML")
        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Login Error")
            Exit Sub
        End Try


        ' A status code of 0 means the login was accepted; only then are the service credentials
        ' stored for later calls.
        If wsOut.Status.Code = 0 Then
            login = wsOut.GWAuthData.UserID
            pw = wsOut.GWAuthData.Password
        Else
            MsgBox("An error occured.  " & wsOut.Status.Message & "  If you have setup your account with DorteMex at support.vendor.example, please go to Setup>Options and verify your account number and password.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Login Error")
            Me.Close()
            Exit Sub

        End If

        ' Order matters: the list must be filled before it is scanned for Pending rows, and
        ' GetTokens needs login and pw set above.
        LoadListView()
        GetTokens()
        Dim pendingArr As New ArrayList
        For Each li As ListViewItem In JobsLVW.Items
            If li.SubItems(2).Text = "Pending" Then
                ' Each entry is "id|client folder", e.g. "1234|Smith", which CheckGWStatus splits
                ' back on the bar.
                pendingArr.Add(li.SubItems(0).Text & "|" & li.SubItems(1).Text)
            End If
        Next
        ' A worker that is already running is left alone, so this pass of checks is dropped rather
        ' than queued.
        If BackgroundWorker1.IsBusy <> True Then
            ' Start the asynchronous operation.
            BackgroundWorker1.RunWorkerAsync(pendingArr)
        End If

    End Sub

    ''' <summary>
    ''' Column and direction of the last sort; together they let a second click on the same column
    ''' flip the order.
    ''' </summary>
    Private sortOrder As SortOrder
    Private sortColumn As ColumnHeader

    ''' <summary>
    ''' Clicking a new column sorts ascending. Clicking the same column again toggles between
    ''' ascending and descending, so three clicks give ascending, descending, ascending.
    ''' </summary>
    Private Sub JobsLVW_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles JobsLVW.ColumnClick

        Dim clickedCol As ColumnHeader = Me.JobsLVW.Columns(e.Column)

        Dim newSortOrder As SortOrder

        If (sortColumn Is Nothing) Then
            newSortOrder = SortOrder.Ascending
        Else
            If clickedCol.Equals(sortColumn) And sortOrder = SortOrder.Ascending Then
                newSortOrder = SortOrder.Descending
            Else
                newSortOrder = SortOrder.Ascending
            End If
        End If

        sortColumn = clickedCol
        sortOrder = newSortOrder

        ' A fresh GWLVWSort is built for the clicked column index and order each time, and Sort
        ' applies it at once.
        JobsLVW.ListViewItemSorter = New GWLVWSort(e.Column, newSortOrder)

        JobsLVW.Sort()

    End Sub

    Private Sub JobsLVW_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles JobsLVW.DrawColumnHeader

        ' Owner drawing is enabled only so these handlers run; headers and items still draw with
        ' the default look.
        e.DrawDefault = True

    End Sub

    Private Sub JobsLVW_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles JobsLVW.DrawItem

        e.DrawDefault = True
        ' In a checkbox list the state image index follows Checked (0 unchecked, 1 checked).
        ' Forcing 2 on rows that are not Completed keeps them from showing as checked, and
        ' DownloadBTN_Click skips them because it collects only index 1.
        If e.Item.SubItems(2).Text <> "Completed" Then
            e.Item.StateImageIndex = 2
        End If

    End Sub

    Private Sub JobsLVW_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles JobsLVW.ItemChecked
        ' Checking a row resets its state image, so rows that are not Completed are forced back to
        ' 2 after each check.
        If e.Item.SubItems(2).Text <> "Completed" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    Private Sub CheckAllCBK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAllCBK.CheckedChanged

        For Each item As ListViewItem In JobsLVW.Items
            ' Setting Checked fires ItemChecked for each row, which keeps rows that are not
            ' Completed at state image 2.
            item.Checked = CheckAllCBK.Checked
        Next

    End Sub

    Private Sub ExitBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitBTN.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the list from GW.CFG. For the line
    ''' "7&gt;&lt;Clients\S\Smith\TAX\2014\DorteMex&gt;&lt;Completed&gt;&lt;t1&gt;&lt;t2&gt;&lt;scan&gt;&lt;",
    ''' the subitems are 0 "7", 1 the client folder, 2 "Completed", 3 "t1", 4 "t2", 5 "scan", 6 ""
    ''' and 7 the full path. Other handlers rely on index 2 holding the status.
    ''' </summary>
    Private Sub LoadListView()

        Dim tempString As String
        Dim nonComplete As Boolean
        Dim sLines() As String
        Dim sLine As String
        Dim cLine() As String
        Dim tempLI As ListViewItem
        Dim i As Integer
        Dim clname As String

        JobsLVW.Items.Clear()
        ' When ShowCompleteCHK is checked, rows already marked Downloaded are hidden.
        nonComplete = ShowCompleteCHK.Checked

        If My.Computer.FileSystem.FileExists(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG") Then
            tempString = My.Computer.FileSystem.ReadAllText(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG")
            ' Lines are split on CR LF, matching what File.WriteAllLines produces elsewhere in
            ' this form; a trailing empty line is skipped by the blank check below.
            sLines = Split(tempString, vbCrLf)
            ReDim gwJobs(sLines.GetUpperBound(0))
            gwJobs = sLines
            For Each sLine In gwJobs
                If sLine.Trim <> "" Then
                    cLine = Split(sLine, "><")
                    If cLine(2) = "Downloaded" And nonComplete = True Then
                        Continue For
                    Else
                        tempLI = New ListViewItem
                        tempLI.Text = cLine(0)
                        ' The second field holds a path; only the client folder name taken from it
                        ' is shown in column 1.
                        clname = DDM.DdmTree1.GetClientFolderFromPath(cLine(1))
                        tempLI.SubItems.Add(clname)
                        ' Fields from the status onward are copied unchanged, so every column
                        ' index after 1 matches its field index in the file.
                        For i = 2 To cLine.GetUpperBound(0)
                            tempLI.SubItems.Add(cLine(i))
                        Next
                        ' add a subitem for the full path to the files
                        tempLI.SubItems.Add(cLine(1))
                        If tempLI.SubItems(2).Text <> "Completed" Then
                            tempLI.StateImageIndex = 2
                        End If
                        JobsLVW.Items.Add(tempLI)
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub ShowCompleteCHK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowCompleteCHK.CheckedChanged

        LoadListView()

    End Sub

    ''' <summary>
    ''' Replaces GW.CFG with every job the service returns for an empty query, after a Yes/No
    ''' prompt. Download fields and local statuses such as Downloaded are lost.
    ''' </summary>
    Private Sub RebuildGWFile()
        Dim res As MsgBoxResult
        res = MsgBox("This will rebuild your DorteMex database.  Are you sure you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.MsgBoxSetForeground, "Rebuild")
        If res = MsgBoxResult.No Then
            Exit Sub
        End If
        Dim gwClient As New DorteMex.DorteMex.PrimaryServicesClient
        gwClient.ClientCredentials.UserName.UserName = login 'UserID
        gwClient.ClientCredentials.UserName.Password = pw 'Password
        Dim inpQuery As New jobQueryCriteria

        Dim gwStatus As jobStatusQueryRsp = gwClient.getJobStatus(inpQuery)

        If gwStatus.error Then
            MsgBox("Error code: " & gwStatus.errorCode.ToString & " Error Summary: " & gwStatus.errorSummary.ToString & " Error Detail: " & gwStatus.errorDetails.ToString)
        Else
            Dim returnJobs() As job = gwStatus.jobs
            MsgBox("Returned " & gwStatus.jobs.Count.ToString & " jobs.")
            ' One output line per returned job, indexed by x in the same order as the service
            ' returned them.
            Dim outString(returnJobs.GetUpperBound(0)) As String
            Dim tmpString As String
            Dim x As Int64 = 0
            For Each j As job In returnJobs
                tmpString = "Clients\"
                ' clientId must not be empty, or Substring throws. Example: client "S123", name
                ' "Smith" gives Clients\S\Smith\TAX\2014\DorteMex.
                tmpString += j.clientId.Substring(0, 1) & "\"
                tmpString += j.clientName & "\"
                tmpString += "TAX\2014\" & "DorteMex"
                ' The line ends with "><", so splitting it later gives seven fields, the last
                ' empty. The download handlers need this, because they write field 6.
                outString(x) = j.id.ToString & "><" & tmpString & "><" & j.status.ToString & _
                    "><" & j.submittedTime.ToString & "><" & j.completedTime.ToString & _
                    "><" & j.type & "><"
                x += 1
            Next
            ' WriteAllLines overwrites the whole file.
            File.WriteAllLines(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG", outString)
        End If
        LoadListView()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread with a list of "id|client" strings. It queries each job by id and
    ''' writes any status other than Submitted into field 2 of the matching GW.CFG line. Result is
    ''' True when at least one job moved on, so the list is reloaded only then.
    ''' </summary>
    Private Sub CheckGWStatus(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim retval As Boolean

        retval = False

        Dim clientName As String

        Dim gwClient As New DorteMex.DorteMex.PrimaryServicesClient
        gwClient.ClientCredentials.UserName.UserName = login 'UserID
        gwClient.ClientCredentials.UserName.Password = pw 'Password

        For Each job As String In e.Argument
            Dim qc As New jobQueryCriteria
            ' For "1234|Smith", clientName is "Smith" and the job id is "1234". The client name is
            ' used only in the error message.
            clientName = job.Split("|")(1)
            qc.jobId = job.Split("|")(0)
            Dim jobStatus As jobStatusQueryRsp = gwClient.getJobStatus(qc)

            If jobStatus.error Then
                MsgBox("Error code: " & jobStatus.errorCode.ToString & " Summary: " & jobStatus.errorSummary.ToString & " Detail: " & qc.jobId & " " & clientName & " " & jobStatus.errorDetails.ToString)
            Else
                Dim returnJobs() As job = jobStatus.jobs
                For Each j As job In returnJobs
                    ' Jobs still Submitted are left untouched. Failed jobs are reported and then
                    ' still written to the file like any other new status.
                    If j.status <> jobStatusType.Submitted Then
                        If j.status = jobStatusType.Failed Then
                            MsgBox("There was a problem with the document submitted for " & j.clientName & ". They will need to be rescanned and sent again.  No tokens were used for this job.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Job Failed")
                        End If
                        'update gw.cfg
                        If My.Computer.FileSystem.FileExists(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG") Then
                            ' The file is read and rewritten once per changed job, so a later job
                            ' sees the edits made for earlier ones.
                            Dim lines() As String = System.IO.File.ReadAllLines(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG")
                            Dim values() As String
                            For i As Integer = 0 To lines.GetUpperBound(0)
                                values = Split(lines(i), "><")
                                ' Matching is on the trimmed id in field 0; if an id appears
                                ' twice, every matching line is updated.
                                If values(0).Trim = j.id.Trim Then
                                    values(2) = j.status.ToString
                                    lines(i) = Join(values, "><")
                                End If
                            Next
                            File.WriteAllLines(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG", lines)
                        End If
                        'reload listview
                        retval = True
                    End If
                Next
            End If
        Next

        e.Result = retval

    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' This handler runs after the worker ends; the list is rebuilt only when the worker
        ' reported a change.
        If CBool(e.Result) Then
            LoadListView()
        End If

    End Sub

    Private Sub RefreshBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshBTN.Click
        Dim pendingArr As New ArrayList
        For Each li As ListViewItem In JobsLVW.Items
            ' Unlike the load handler, this also rechecks Submitted rows.
            If li.SubItems(2).Text = "Pending" Or li.SubItems(2).Text = "Submitted" Then
                pendingArr.Add(li.SubItems(0).Text & "|" & li.SubItems(1).Text)
            End If
        Next
        If BackgroundWorker1.IsBusy <> True Then
            ' Start the asynchronous operation.
            BackgroundWorker1.RunWorkerAsync(pendingArr)
        End If
        ' Hiding and reshowing the list with a short pause forces it to redraw, so the draw
        ' handlers reapply the state images.
        JobsLVW.Visible = False
        Thread.Sleep(50)
        JobsLVW.Visible = True
    End Sub

    Private Sub DownloadBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DownloadBTN.Click

        Dim itemChecked As Boolean = False
        For Each li As ListViewItem In JobsLVW.CheckedItems
            ' This check only asks that at least one checked row is Completed; the rows actually
            ' sent are chosen by state image below.
            If li.SubItems(2).Text.ToUpper = "COMPLETED" Then
                itemChecked = True
            End If
        Next
        If itemChecked = False Then
            MsgBox("You must check at least one job to download.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "No Jobs Selected")
            Exit Sub
        End If
        ' Starts as an empty array and grows by one slot per matching row.
        Dim downarr(-1) As ListViewItem
        For Each itm As ListViewItem In JobsLVW.Items
            ' Index 1 marks a checked row that the draw and check handlers did not force to 2, so
            ' only checked Completed rows are sent.
            If itm.StateImageIndex = 1 Then
                ReDim Preserve downarr(downarr.GetUpperBound(0) + 1)
                downarr(downarr.GetUpperBound(0)) = itm
            End If
        Next
        ' GWDownload gets the chosen rows and the service credentials; once its modal dialog
        ' closes, its downloaded list holds "id|value" strings.
        Dim gwd As New GWDownload(downarr, login, pw)
        gwd.ShowDialog()
        Dim refreshme As Boolean = False
        For Each s As String In gwd.downloaded
            If My.Computer.FileSystem.FileExists(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG") Then
                Dim lines() As String = System.IO.File.ReadAllLines(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG")
                Dim values() As String
                For i As Integer = 0 To lines.GetUpperBound(0)
                    values = Split(lines(i), "><")
                    ' For "7|C:\out\7.zip", the line with id 7 becomes Downloaded, field 4 gets
                    ' today's date and field 6 gets "C:\out\7.zip".
                    If values(0).Trim = s.Split("|")(0).Trim Then
                        values(2) = "Downloaded"
                        values(4) = DateTime.Now.Date.ToString
                        values(6) = s.Split("|")(1).Trim
                        lines(i) = Join(values, "><")
                    End If
                Next
                File.WriteAllLines(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG", lines)
            End If
            ' The list is reloaded only when at least one job was reported as downloaded.
            refreshme = True
        Next
        If refreshme Then
            LoadListView()
        End If
    End Sub

    ''' <summary>
    ''' Fills the token labels from the service. Used is spent plus on hold, so 10 spent and 2 on
    ''' hold shows 12. On a connection or service error the labels are left as they were.
    ''' </summary>
    Private Sub GetTokens()

        Dim tokenRet As tokenInventoryRsp
        Dim tokenInv As tokenInventory
        Dim gwClient As New DorteMex.DorteMex.PrimaryServicesClient
        gwClient.ClientCredentials.UserName.UserName = login 'UserID
        gwClient.ClientCredentials.UserName.Password = pw 'Password

        Try
            tokenRet = gwClient.getTokenInfo()
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End Try

        If tokenRet.error Then
            MsgBox(tokenRet.errorDetails)
            Exit Sub
        End If
        tokenInv = tokenRet.tokenInventory

        TokensAvailableLBL.Text = tokenInv.balance.ToString
        TokensTotalLBL.Text = tokenInv.bought.ToString
        TokensUsedLBL.Text = (tokenInv.spent + tokenInv.onHold).ToString

    End Sub

    ''' <summary>
    ''' Sends every selected row, whether or not it is checked, through the same download dialog and
    ''' updates GW.CFG the same way as DownloadBTN_Click.
    ''' </summary>
    Private Sub RedownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedownloadToolStripMenuItem.Click

        'Only available on 'DownLoaded status
        'Download zip
        'update config file/status item
        'Update listview

        Dim downarr(-1) As ListViewItem
        For Each itm As ListViewItem In JobsLVW.Items
            If itm.Selected = True Then
                ReDim Preserve downarr(downarr.GetUpperBound(0) + 1)
                downarr(downarr.GetUpperBound(0)) = itm
            End If
        Next
        Dim gwd As New GWDownload(downarr, login, pw)
        gwd.ShowDialog()
        Dim refreshme As Boolean = False
        For Each s As String In gwd.downloaded
            If My.Computer.FileSystem.FileExists(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG") Then
                Dim lines() As String = System.IO.File.ReadAllLines(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG")
                Dim values() As String
                For i As Integer = 0 To lines.GetUpperBound(0)
                    values = Split(lines(i), "><")
                    If values(0).Trim = s.Split("|")(0).Trim Then
                        values(2) = "Downloaded"
                        values(4) = DateTime.Now.Date.ToString
                        ' The value after the bar is stored untrimmed here, unlike in
                        ' DownloadBTN_Click.
                        Dim zip As String = s.Split("|")(1)
                        values(6) = zip
                        lines(i) = Join(values, "><")
                    End If
                Next
                File.WriteAllLines(DDM.dataPath.TrimEnd("\") & "\" & "GW.CFG", lines)
            End If
            refreshme = True
        Next
        If refreshme Then
            LoadListView()
        End If
    End Sub

    Private Sub ReDownloadStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ReDownloadStrip.Opening
        ' The menu opens only when the first selected row is already Downloaded; with no selection
        ' it is cancelled.
        If JobsLVW.SelectedItems.Count <> 0 Then
            If JobsLVW.SelectedItems(0).SubItems(2).Text.ToUpper <> "DOWNLOADED" Then
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub JobsLVW_ItemSelectionChanged(sender As System.Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles JobsLVW.ItemSelectionChanged
        ' Selecting a row also checks it, which runs the ItemChecked rule above; deselecting
        ' leaves the check as it is.
        If e.IsSelected Then
            e.Item.Checked = True
        End If
    End Sub
End Class
