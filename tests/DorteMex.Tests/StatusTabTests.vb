Imports System.IO
Imports DorteMex

' The "Job Status" tab: the list from GW.CFG, Refresh, Download and the Ctrl+F2 rebuild.
Public Class StatusTabTests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets a fresh Host: its own temporary tax-program folders, a new account with no
    ''' tokens, and BELRITEC14 as the working directory, all undone by Dispose.
    ''' </summary>
    Private ReadOnly host As New Host

    ''' <summary>
    ''' Reads GW.CFG back as rows of fields split on "&gt;&lt;"; the tests read field 0 as the job
    ''' id, 2 as the status and 5 as the job type.
    ''' </summary>
    Private Function Cfg() As String()()
        Return File.ReadAllLines(host.GWCfg).Select(Function(l) l.Split({"><"}, StringSplitOptions.None)).ToArray()
    End Function

    ''' <summary>
    ''' NoMessage turns any message box shown during the refresh into a failed assertion instead of
    ''' a window left waiting for an answer.
    ''' </summary>
    Friend Shared Sub Refresh(f As DortemexStatus)
        Host.NoMessage(Sub()
                           f.RefreshBTN.PerformClick()
                           Host.WaitFor(Function() Not f.BackgroundWorker1.IsBusy)
                       End Sub)
    End Sub

    ''' <summary>
    ''' dlg is reassigned for every window shown, so the result is the download window only if no
    ''' other window follows it; the timer clicks its cancel button once the text reads
    ''' "&amp;Close", which is how a finished worker shows.
    ''' </summary>
    Friend Shared Function Download(f As DortemexStatus, action As Action) As GWDownload
        Dim dlg As GWDownload = Nothing
        Dialogs.WhileShowing(action, Sub(d)
                                         dlg = TryCast(d, GWDownload)
                                         If dlg IsNot Nothing Then Host.ClickWhen(dlg.CancelBTN, "&Close")
                                     End Sub)
        Return dlg
    End Function

    <Fact>
    Public Sub ListsJobsHidesDownloadedSortsAndChecksAll()
        Dim folder = Path.Combine(host.ClientFolder(123456789), "DorteMex")
        ' Three jobs for one client folder: 7 Completed, 12 already Downloaded and 9 Pending; the
        ' last field stays empty until a download fills it.
        File.WriteAllLines(host.GWCfg, {"7><" & folder & "><Completed><1/2/2026><Not Downloaded><ORGANIZE><",
                                        "12><" & folder & "><Downloaded><1/1/2026><1/3/2026><POPULATE><2",
                                        "9><" & folder & "><Pending><1/4/2026><Not Downloaded><ORGANIZE_TRADES><"})
        Dim f = host.Start()
        f.TabControl1.SelectedTab = f.StatusPAGE
        ' The list keeps its designer's descending order of job ids (as text).
        Assert.Equal({"9", "7"}, f.JobsLVW.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        ' A GW.CFG line carries only the folder, yet the row shows the client's name from
        ' name14.ndx with the last four SSN digits.
        Assert.Equal("ADAMS, ANN (6789)", f.JobsLVW.Items(0).SubItems(1).Text)
        ' Setting ShowCompleteCHK to False brings back the downloaded job 12, appended after the
        ' others.
        f.ShowCompleteCHK.Checked = False
        Assert.Equal({"9", "7", "12"}, f.JobsLVW.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        ' OnColumnClick is protected, so it is invoked by reflection to act as a click on the id
        ' header; ids sort as numbers (7, 9, 12), since as text 12 would come first.
        f.JobsLVW.GetType().GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.JobsLVW, {New ColumnClickEventArgs(0)})
        Assert.Equal({"7", "9", "12"}, f.JobsLVW.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        ' A second click on the same column reverses the order.
        f.JobsLVW.GetType().GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.JobsLVW, {New ColumnClickEventArgs(0)})
        Assert.Equal({"12", "9", "7"}, f.JobsLVW.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        f.CheckAllCBK.Checked = True
        Assert.All(f.JobsLVW.Items.Cast(Of ListViewItem), Sub(i) Assert.True(i.Checked))
    End Sub

    ' Refresh logs in, shows the account's tokens and takes the service's status of pending jobs;
    ' Download saves and unpacks the result, copies the return XML to IMPORT and marks the job.
    <Fact>
    Public Sub RefreshShowsTokensAndStatusAndDownloadUnpacksTheResult()
        ' Tokens are recorded before Start, so the first refresh inside Start already reads them.
        host.BuyTokens(5)
        Dim f = host.Start()
        Assert.Equal("5", f.TokensAvailableLBL.Text)
        SubmitTabTests.SubmitJob(host, f, populate:=True)
        f.TabControl1.SelectedTab = f.StatusPAGE
        Refresh(f)
        Assert.Equal("Completed", Cfg()(0)(2))
        ' A populate job is estimated at 2 tokens, so 5 bought leaves 3.
        Assert.Equal({"5", "2", "3"}, {f.TokensBoughtLBL.Text, f.TokensUsedLBL.Text, f.TokensAvailableLBL.Text})
        f.JobsLVW.Items(0).Checked = True
        Dim dlg = Download(f, Sub() f.DownloadBTN.PerformClick())
        ' The value after "|" is the one later written as the last field of the job's GW.CFG line.
        Assert.Equal({"1001|2"}, dlg.downloaded)
        Dim folder = Path.Combine(host.ClientFolder(123456789), "DorteMex")
        Assert.Equal({"1001.xml", "w2.pdf"}, Directory.GetFiles(folder).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n))
        Dim import = Path.Combine(host.Root, "BELRITEC14", "IMPORT", "00ECB570-2014.xml")
        Assert.Equal("w2.pdf", XElement.Load(import).Element("received").Attribute("name").Value)
        Assert.Equal({"Downloaded", "2"}, {Cfg()(0)(2), Cfg()(0)(6)})
        ' With ShowCompleteCHK still at its start value, a job marked Downloaded leaves the list.
        Assert.Empty(f.JobsLVW.Items)
        ' Re-download from the right-click menu brings the result back.
        File.Delete(import)
        f.ShowCompleteCHK.Checked = False
        ' The right-click command is driven through a selected row rather than a checked one.
        f.JobsLVW.Items(0).Selected = True
        Download(f, Sub() f.RedownloadToolStripMenuItem.PerformClick())
        Assert.True(File.Exists(import))
    End Sub

    ' Cancel closes the download window and stops the download, with no error for the job in hand.
    <Fact>
    Public Sub CancelStopsTheDownloadBeforeTheNextJob()
        host.BuyTokens(2)
        Dim f = host.Start()
        SubmitTabTests.SubmitJob(host, f)
        SubmitTabTests.SubmitJob(host, f)
        f.TabControl1.SelectedTab = f.StatusPAGE
        Refresh(f)
        Assert.Equal(2, f.JobsLVW.Items.Count)
        ' Built directly with both rows and the service password as Host writes it to accounts.txt
        ' ("svc" plus the account number), so Cancel can be pressed as soon as the window is
        ' shown.
        Dim dlg As New GWDownload(f.JobsLVW.Items.Cast(Of ListViewItem).ToArray(), host.Login, "svc" & host.Acct)
        AddHandler dlg.Shown, Sub() dlg.CancelBTN.PerformClick()
        dlg.ShowDialog()
        ' The worker may still be finishing the job in hand; any window it opens meanwhile is
        ' closed and counted, and none may appear.
        Assert.Empty(Dialogs.WhileShowing(Sub() Pump(Function() Not dlg.BackgroundWorker1.IsBusy), Sub(d) d.Close()))
        Assert.True(dlg.downloaded.Length < 2, String.Join(" ", dlg.downloaded))
    End Sub

    ' A trades-only result comes as TradeSheet.xls: it is turned into CSV beside it and copied to IMPORT.
    <Fact>
    Public Sub ATradeSheetIsConvertedToCsvAndCopiedToImport()
        host.BuyTokens(2)
        Dim f = host.Start()
        SubmitTabTests.SubmitJob(host, f, trades:=True)
        f.TabControl1.SelectedTab = f.StatusPAGE
        Refresh(f)
        f.JobsLVW.Items(0).Checked = True
        Download(f, Sub() f.DownloadBTN.PerformClick())
        Dim folder = Path.Combine(host.ClientFolder(123456789), "DorteMex")
        Assert.Equal({"""Document"",""Bytes"",""Client ID""", """w2.pdf"",""" & New FileInfo(Path.Combine(folder, "w2.pdf")).Length & """,""00ECB570"""},
                     File.ReadAllLines(Path.Combine(folder, "TradeSheet.csv")))
        Assert.Equal({"00ECB570-2014.xls"}, Directory.GetFiles(Path.Combine(host.Root, "BELRITEC14", "IMPORT"), "*-2014.xls").Select(Function(p) Path.GetFileName(p)))
    End Sub

    ' The service takes only the account's own service login and password.
    <Fact>
    Public Sub TheServiceRefusesAWrongServicePassword()
        Dim client As New Global.DorteMex.DorteMex.PrimaryServicesClient()
        client.ClientCredentials.UserName.UserName = host.Login
        client.ClientCredentials.UserName.Password = "svc" & host.Acct & "x"
        ' The call runs on a pool thread, and Wait wraps its fault, so any exception type is
        ' accepted and the HTTP 401 is looked for in its full text.
        Dim refused = Assert.ThrowsAny(Of Exception)(Sub() Threading.Tasks.Task.Run(Function() client.getTokenInfo()).Wait())
        Assert.Contains("401", refused.ToString())
    End Sub

    <Fact>
    Public Sub CtrlF2RebuildsGWCfgFromTheService()
        host.BuyTokens(1)
        Dim f = host.Start()
        SubmitTabTests.SubmitJob(host, f)
        ' With GW.CFG deleted, the job is known only to the service.
        File.Delete(host.GWCfg)
        ' OnKeyDown is invoked by reflection with Ctrl+F2; the box titled Rebuild is answered Yes
        ' and any other OK.
        Dim seen = Dialogs.WhileShowing(
            Sub() f.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.Control Or Keys.F2)}),
            Sub(d) Host.Press(d, If(d.Text = "Rebuild", "Yes", "OK")))
        Assert.Contains("Rebuild", seen)
        Dim line = Cfg().Single()
        ' The rebuilt folder ends in upper-case DORTEMEX, not the DorteMex written at submit, and
        ' the comparison is case-exact.
        Assert.Equal({"1001", Path.Combine(host.ClientFolder(123456789), "DORTEMEX"), "Completed"}, line.Take(3))
        Assert.Equal("ORGANIZE", line(5))
        Assert.Equal("1001", f.JobsLVW.Items(0).Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub
End Class
