Imports System.IO
Imports DorteMex

' The "Submit Jobs" tab of DorteMex's main window, against the service stand-in.
Public Class SubmitTabTests
    Implements IDisposable
    ''' <summary>
    ''' Every test starts from a new Host, so the job folder holds no saved jobs.
    ''' </summary>
    Private ReadOnly host As New Host
    ''' <summary>
    ''' The first client's SSN from Host.Clients; the tests pick that client as index 0 of the
    ''' client list.
    ''' </summary>
    Private Const Adams As Integer = 123456789

    ''' <summary>
    ''' Each saved job is one file in DBF\DorteMex whose name carries its fields separated by "!",
    ''' and a "SENT" prefix once submitted.
    ''' </summary>
    Private Function JobFiles() As String()
        Return Directory.GetFiles(Path.Combine(host.Dbf, "DorteMex")).Select(Function(f) Path.GetFileName(f)).ToArray()
    End Function

    ' Picks the file in the (cancelled) Add Files dialog, as its FileNames are read either way.
    Friend Shared Function AddFile(f As DortemexStatus, file As String) As List(Of String)
        ' FileName is set before the click because the dialog's FileNames are read even when the
        ' dialog is closed rather than confirmed.
        f.AddFilesDLG.FileName = file
        ' Titles other than "Open" are the messages the add produced, so an empty list means the
        ' file was accepted.
        Return Dialogs.WhileShowing(Sub() f.AddFilesBTN.PerformClick(), Sub(d) If d.Text = "Open" Then d.Close() Else Host.Press(d, "OK")).Except({"Open"}).ToList()
    End Function

    ''' <summary>Builds a ready job for the first client through the tab and submits it.</summary>
    Friend Shared Function SubmitJob(host As Host, f As DortemexStatus, Optional populate As Boolean = False, Optional trades As Boolean = False) As List(Of String)
        f.WhichClientCMB.SelectedIndex = 0
        f.PopulateCHK.Checked = populate
        f.TradesCHK.Checked = trades
        AddFile(f, host.Pdf(Adams, "w2.pdf"))
        f.ReadyBTN.PerformClick()
        ' Only checked saved jobs are submitted; the job just made ready is the first row.
        f.SavedJobsLVW.Items(0).Checked = True
        Return Submit(f)
    End Function

    ''' <summary>Submits the checked jobs, answering the upload window and the questions.</summary>
    Friend Shared Function Submit(f As DortemexStatus) As List(Of String)
        Return Dialogs.WhileShowing(Sub() f.SubmitBTN.PerformClick(),
                                    Sub(d)
                                        ' The upload window is closed once its worker is done;
                                        ' "Already Submitted" is answered Yes so a repeat job
                                        ' still goes, every other box OK.
                                        If TypeOf d Is GWUpload Then Host.ClickWhen(CType(d, GWUpload).CloseBTN, "&Close") Else Host.Press(d, If(d.Text = "Already Submitted", "Yes", "OK"))
                                    End Sub)
    End Function

    <Fact>
    Public Sub PickingAClientAndJobOptionsSaveTheJobWithItsTokenEstimate()
        Dim f = host.Start()
        Assert.Equal({"ADAMS, ANN (6789)", "BAKER, BOB (4444)"}, f.WhichClientCMB.Items.Cast(Of Object).Select(Function(i) i.ToString))
        f.WhichClientCMB.SelectedIndex = 0
        Assert.Equal(host.ClientFolder(Adams), CType(f.WhichClientCMB.SelectedItem, WhichClientCMBItem).Path)
        f.PopulateCHK.Checked = True
        ' The estimate follows the options: Populate alone costs 2 tokens, Populate with Trades 3.
        Assert.Equal("2", f.TokensNeededLBL.Text)
        f.TradesCHK.Checked = True
        Assert.Equal("3", f.TokensNeededLBL.Text)
        ' The date goes into a file name, so its "/" separators, which would be read as folders,
        ' become "-".
        Dim today = Date.Today.ToString("d").Replace("/", "-")
        ' Fields of the name: encrypted client id, job type 3, empty address, Windows user, date
        ' and ready False.
        Assert.Equal({"00ECB570!3!!" & Environment.UserName & "!" & today & "!False"}, JobFiles())
        Assert.Equal("POPULATE_TRADES", f.SavedJobsLVW.Items(0).SubItems(3).Text)
        f.OrgLiteRDO.Checked = True
        ' OrgLite disables Populate, so the job becomes type 4.
        Assert.False(f.PopulateCHK.Enabled)
        f.EmailCHK.Checked = True
        f.EmailTXT.Text = "prep@example.com"
        Assert.Equal({"No File To Send"}, Dialogs.WhileShowing(Sub() f.ReadyBTN.PerformClick(), Sub(d) Host.Press(d, "OK")))
        ' Ready refuses a job without files; one file makes it ready, as type 4 with the address.
        AddFile(f, host.Pdf(Adams, "w2.pdf"))
        f.ReadyBTN.PerformClick()
        Assert.Equal({"00ECB570!4!prep@example.com!" & Environment.UserName & "!" & today & "!True"}, JobFiles())
        Assert.Equal("True", f.SavedJobsLVW.Items(0).SubItems(2).Text)
    End Sub

    <Fact>
    Public Sub AddFilesRefusesLockedPdfsAndAnEleventhFileAndRemoveDropsOne()
        Dim f = host.Start()
        f.WhichClientCMB.SelectedIndex = 0
        ' A PDF with a user password is refused and nothing is listed.
        Assert.Equal({"Password Protected"}, AddFile(f, host.Pdf(Adams, "locked.pdf", "secret")))
        Assert.Empty(f.FilestosubmitLBX.Items)
        ' Ten files fill the limit, so an eleventh is refused.
        For i = 1 To 10
            AddFile(f, host.Pdf(Adams, "doc" & i & ".pdf"))
        Next
        Assert.Equal({"Too Many Files"}, AddFile(f, host.Pdf(Adams, "doc11.pdf")))
        Assert.Equal(10, f.FilestosubmitLBX.Items.Count)
        f.FilestosubmitLBX.SelectedIndex = 0
        f.RemoveFilesBTN.PerformClick()
        Dim jobFile = Path.Combine(host.Dbf, "DorteMex", JobFiles().Single())
        ' Removing the first row rewrites the job file with one path per line, doc2 to doc10
        ' (Range(2, 9)).
        Assert.Equal(Enumerable.Range(2, 9).Select(Function(i) Path.Combine(host.ClientFolder(Adams), "doc" & i & ".pdf")), File.ReadAllLines(jobFile))
    End Sub

    <Fact>
    Public Sub AnInvalidAddressIsRefusedAndSavedJobsLoadAndRemove()
        Dim f = host.Start()
        f.WhichClientCMB.SelectedIndex = 0
        Dim w2 = host.Pdf(Adams, "w2.pdf")
        AddFile(f, w2)
        f.EmailTXT.Text = "nobody"
        ' The address is checked when the email box is ticked; "nobody" is refused.
        Assert.Equal({"Invalid Email"}, Dialogs.WhileShowing(Sub() f.EmailCHK.Checked = True, Sub(d) Host.Press(d, "OK")))
        ' Showing the second client clears the file list, while the first client's job stays
        ' saved.
        f.WhichClientCMB.SelectedIndex = 1
        Assert.Empty(f.FilestosubmitLBX.Items)
        f.SavedJobsLVW.Items(0).Selected = True
        ' Loading the saved job switches back to its client and lists its file again.
        f.LoadJobCNTXT.PerformClick()
        Assert.Equal(0, f.WhichClientCMB.SelectedIndex)
        Assert.Equal({w2}, f.FilestosubmitLBX.Items.Cast(Of String))
        f.SavedJobsLVW.Items(0).Selected = True
        f.RemoveJobCNTXT.PerformClick()
        Assert.Empty(JobFiles())
        Assert.Empty(f.SavedJobsLVW.Items)
    End Sub

    <Fact>
    Public Sub SubmitZipsTheReadyJobUploadsItAndMarksItSent()
        ' Three tokens cover the populate job's 2.
        host.BuyTokens(3)
        Dim f = host.Start()
        Assert.Contains("Upload", SubmitJob(host, f, populate:=True))
        ' The zip holds the PDF under its bare name, without the folder.
        Dim zip = Path.Combine(host.ClientFolder(Adams), "DorteMex", "gwtosend.zip")
        Using z = Ionic.Zip.ZipFile.Read(zip)
            Assert.Equal({"w2.pdf"}, z.EntryFileNames)
        End Using
        Dim line = File.ReadAllLines(host.GWCfg).Single().Split({"><"}, StringSplitOptions.None)
        ' 1001 is the first id the service hands out; the job stays Pending until a refresh.
        Assert.Equal({"1001", Path.Combine(host.ClientFolder(Adams), "DorteMex"), "Pending"}, line.Take(3))
        Assert.Equal("POPULATE", line(5))
        ' A submitted job is renamed with the SENT prefix and leaves the saved list.
        Assert.StartsWith("SENT", JobFiles().Single())
        Assert.Empty(f.SavedJobsLVW.Items)
        Dim stored = XElement.Load(Path.Combine(Host.Data, "PrimaryServices", host.Login, "jobs", "1001", "job.xml"))
        Assert.Equal("00ECB570", stored.Element("clientId").Value)
        Assert.True(File.Exists(Path.Combine(Host.Data, "PrimaryServices", host.Login, "jobs", "1001", "gwtosend.zip")))
    End Sub

    ' Submitting one client's job keeps the job of the client on the screen: an option ticked
    ' then saves that job with its files.
    <Fact>
    Public Sub AfterSubmitTheShownClientsJobKeepsItsFiles()
        host.BuyTokens(1)
        Dim f = host.Start()
        f.WhichClientCMB.SelectedIndex = 0
        AddFile(f, host.Pdf(Adams, "w2.pdf"))
        ' The first client's job is made ready; the second client's file is only listed, not
        ' readied.
        f.ReadyBTN.PerformClick()
        f.WhichClientCMB.SelectedIndex = 1
        Dim k1 = host.Pdf(222334444, "k1.pdf")
        AddFile(f, k1)
        ' The saved row's key is the encrypted client id.
        f.SavedJobsLVW.Items.Find(GWDownload.encryptSSN(Adams.ToString), False)(0).Checked = True
        Assert.Contains("Upload", Submit(f))
        ' Ticking an option after the submit saves the shown client's job, which must still hold
        ' k1.
        f.PopulateCHK.Checked = True
        Dim baker = JobFiles().Single(Function(n) Not n.StartsWith("SENT"))
        Assert.Equal({k1}, File.ReadAllLines(Path.Combine(host.Dbf, "DorteMex", baker)))
    End Sub

    ' The service refuses a job that costs more tokens than the account has; a second job for the
    ' client is asked about and goes as "<id> (1)".
    <Fact>
    Public Sub SubmitIsRefusedWithoutTokensAndAskedAgainForASecondJob()
        ' With no tokens the upload window still appears, but the service refuses the job: no
        ' GW.CFG and no SENT prefix.
        Dim f = host.Start()
        Dim seen = SubmitJob(host, f)
        Assert.Contains("Upload", seen)
        Assert.False(File.Exists(host.GWCfg))
        Assert.DoesNotContain("SENT", JobFiles().Single())
        ' Two tokens pay for two single-token jobs; the refused one used no id, so the ids start
        ' at 1001.
        host.BuyTokens(2)
        SubmitJob(host, f)
        Assert.Contains("Already Submitted", SubmitJob(host, f))
        Dim lines = File.ReadAllLines(host.GWCfg)
        Assert.Equal({"1001", "1002"}, lines.Select(Function(l) l.Split({"><"}, StringSplitOptions.None)(0)))
        Dim second = XElement.Load(Path.Combine(Host.Data, "PrimaryServices", host.Login, "jobs", "1002", "job.xml"))
        ' The repeated job for the same client goes with " (1)" after its id.
        Assert.Equal("00ECB570 (1)", second.Element("clientId").Value)
    End Sub

    ' Before the first job is saved there is no job folder: picking a client clears the screen and
    ' its first option saves the job.
    <Fact>
    Public Sub WithNoJobFolderYetPickingAClientSavesItsJob()
        ' Host creates DBF\DorteMex; deleting it leaves no job folder.
        Directory.Delete(Path.Combine(host.Dbf, "DorteMex"))
        Dim f = host.Start()
        Host.NoMessage(Sub()
                           f.WhichClientCMB.SelectedIndex = 0
                           f.PopulateCHK.Checked = True
                       End Sub)
        ' The folder is created by the first save, which then holds exactly one job.
        Assert.Single(JobFiles())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
    End Sub
End Class
