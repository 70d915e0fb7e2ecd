Imports System.IO
Imports System.Net.Sockets
Imports DorteMex
Imports Microsoft.Win32

''' <summary>
''' The batch form as the Archive Cabinet opens it (New DorteMexBatch), with the program folder
''' (DortemexStatus.exeDir) holding the PtchMgr12.INI its Setup writes, a data folder with
''' Clients\&lt;letter&gt;\&lt;client&gt; and the service stand-in on this project's port.
''' </summary>
Public Class BatchTests
    Implements IDisposable

    ''' <summary>
    ''' Fixed port passed to the service process and polled by the constructor; the two must agree
    ''' for the form to reach the service.
    ''' </summary>
    Private Const Port As Integer = 8751
    ''' <summary>
    ''' A fresh random temp folder for each test instance, so every test starts with no INI, tokens,
    ''' jobs or client folders left by another.
    ''' </summary>
    Private ReadOnly root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly service As Process
    ''' <summary>
    ''' Creating root\service\GWAuthorize and taking its parent gives root\service, the folder
    ''' handed to the service, with GWAuthorize already there for accounts.txt.
    ''' </summary>
    Private ReadOnly data As String = Directory.CreateDirectory(Path.Combine(root, "service", "GWAuthorize")).Parent.FullName

    Public Sub New()
        ' Login, the client folders and the upload checks all hang off these shared fields, reset
        ' for every test.
        DortemexStatus.exeDir = Directory.CreateDirectory(Path.Combine(root, "prog")).FullName
        DortemexStatus.dataPath = Directory.CreateDirectory(Path.Combine(root, "data")).FullName
        DortemexStatus.dbfPath = Directory.CreateDirectory(Path.Combine(root, "dbf")).FullName
        ' Path.Combine keeps the forward slash, giving Clients\A\ADAMS ANN and so on; XY/NOT
        ' LISTED must not get a letter node (the A, B assertion below).
        For Each c In {"A/ADAMS ANN", "B/BAKER BOB", "B/BROWN CAL", "XY/NOT LISTED"}
            Directory.CreateDirectory(Path.Combine(DortemexStatus.dataPath, "Clients", c))
        Next
        ' Same reset as ScanTests, through its shared key: the default source, simplex.
        Registry.SetValue(ScanTests.Scanners, "Default Scanner", "")
        Registry.SetValue(ScanTests.Scanners, "Duplex", "0")
        ' Written before the service starts; 4242 and pass42 match the good Login call, and firm42
        ' is the folder BuyTokens and the job checks use.
        File.WriteAllText(Path.Combine(data, "GWAuthorize", "accounts.txt"), "4242|pass42|firm42|svc42|0" & vbLf)
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(DortemexStatus).Assembly.Location), "ServiceStandIn.exe")
        ' Runs the service under mono with the port and data folder as arguments, the paths quoted
        ' because the temp folder may hold spaces.
        service = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & Port & " """ & data & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Tries up to 100 connects, 100 ms apart (about 10 s), until the port answers; if it never
        ' does, the loop simply ends and the tests fail later at login.
        For i = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ' The account's login as the cabinet's Setup>Options writes it (the password wrapped by Encode).
    Private Shared Sub Login(account As String, password As String)
        ' A throwaway form supplies Encode; the file is replaced on each call, so the second pass
        ' of the login test sees only the wrong password.
        File.WriteAllLines(Path.Combine(DortemexStatus.exeDir, "PtchMgr12.INI"),
                           {"[PatchManager]", "ACCT=" & account, "EFIN=123456", "PWD=" & New DorteMexBatch().Encode(password)})
    End Sub

    Private Sub BuyTokens(count As Integer)
        ' The count is plain text under PrimaryServices\firm42; BuyTokens(4) is what makes the
        ' form show 4 available.
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(data, "PrimaryServices", "firm42")).FullName, "tokens"), count.ToString())
    End Sub

    Private Shared Function Open() As DorteMexBatch
        Dim f As New DorteMexBatch
        f.Show()
        ' The client tree may still be empty right after Show, so events are pumped until it has
        ' nodes before any lookup.
        Ui.WaitFor(Function() f.BatchTVW.Nodes.Count > 0)
        Return f
    End Function

    Private Shared Function Select_(f As DorteMexBatch, letter As String, client As String) As TreeNode
        ' Nodes(key) finds nodes by Name, so this relies on the form naming letter and client
        ' nodes by their text; a missing key gives Nothing and the next lookup throws.
        f.BatchTVW.SelectedNode = f.BatchTVW.Nodes(letter).Nodes(client)
        Return f.BatchTVW.SelectedNode
    End Function

    Private Shared Function Scan(f As DorteMexBatch) As List(Of String)
        ' Returns the titles of the dialogs the click raises, each closed as it appears; an empty
        ' list means the scan went through silently.
        Return Dialogs.WhileShowing(Sub() f.ScanBTN.PerformClick(), Sub(d) d.Close())
    End Function

    ' Without the Setup's file, or with a password the service refuses, the form says so and closes.
    <Fact>
    Public Sub LoginComesFromTheSetupsFileAndTheService()
        ' Nothing writes no INI at all (root is fresh); the second pass writes a wrong password.
        ' Both must end with the form closing itself.
        For Each password In {Nothing, "wrong"}
            If password IsNot Nothing Then Login("4242", password)
            Dim f As New DorteMexBatch
            Dim seen = Dialogs.WhileShowing(Sub()
                                                f.Show()
                                                Ui.WaitFor(Function() f.IsDisposed)
                                            End Sub, Sub(d) If d IsNot f Then d.Close())
            ' Except drops the form's own title, leaving just the error message.
            Assert.Equal({"Login Error"}, seen.Except({f.Text}))
        Next
    End Sub

    ' Lists the clients by letter, finds them, scans a client into its own DorteMex folder when the
    ' tokens allow, refuses a second job for it, changes a job's type, removes one and uploads the
    ' rest to the service.
    <Fact>
    Public Sub ScansClientsWithinTheirTokensAndUploadsAll()
        Login("4242", "pass42")
        BuyTokens(4)
        Dim f = Open()
        Assert.Equal("4", f.TokensAvailableLBL.Text)
        Assert.Equal({"A", "B"}, f.BatchTVW.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

        ' Each press moves to the next client containing the text, lowercase b finding BAKER then
        ' BROWN; a third press has no further match and shows a Search message.
        f.SearchTXT.Text = "b"
        f.SearchBTN.PerformClick()
        Assert.Equal("BAKER BOB", f.BatchTVW.SelectedNode.Text)
        f.SearchBTN.PerformClick()
        Assert.Equal("BROWN CAL", f.BatchTVW.SelectedNode.Text)
        Assert.Equal({"Search"}, Dialogs.WhileShowing(Sub() f.SearchBTN.PerformClick(), Sub(d) d.Close()))

        Select_(f, "A", "ADAMS ANN")
        f.PopulateCHK.Checked = True
        Assert.Empty(Scan(f))
        Dim adams = Path.Combine(DortemexStatus.dataPath, "Clients", "A", "ADAMS ANN", "DorteMex", "gwScan.pdf")
        Assert.Equal(1, ScanTests.Pages(adams))
        Assert.Equal({"ADAMS ANN", "POPULATE", adams, "2", "2"}, f.BatchLVW.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
        ' A second scan for a client whose job is already listed is refused.
        Assert.Equal({"Already Exists"}, Scan(f))

        Select_(f, "B", "BAKER BOB")
        f.TradesCHK.Checked = True
        ' With 4 tokens and Adams's job already costing 2, a Populate plus Trades job for Baker
        ' does not fit and nothing is added.
        Assert.Equal({"Insufficient Tokens"}, Scan(f))
        f.PopulateCHK.Checked = False
        f.TradesCHK.Checked = False
        ' With both boxes cleared the scan is accepted; needed rises to 3, so this plain job costs
        ' 1 beside Adams's 2.
        Assert.Empty(Scan(f))
        Assert.Equal("3", f.TokensNeededLBL.Text)

        ' Row 1 is Baker's; Change and Remove act on the selected row.
        f.BatchLVW.Items(1).Selected = True
        Assert.Equal({"DorteMex Job Type"}, Dialogs.WhileShowing(Sub() f.ChangeBTN.PerformClick(),
                                                                 Sub(d)
                                                                     CType(d, GWBatchJobType).TradesCHK.Checked = True
                                                                     CType(d, GWBatchJobType).OKBTN.PerformClick()
                                                                 End Sub))
        Assert.Equal("ORGANIZE_TRADES", f.BatchLVW.Items(1).SubItems(1).Text)
        ' Worked: Adams 2 plus Baker's ORGANIZE_TRADES job 2 gives 4; removing Baker's row leaves
        ' Adams's 2.
        Assert.Equal("4", f.TokensNeededLBL.Text)
        f.RemoveBTN.PerformClick()
        Assert.Equal("2", f.TokensNeededLBL.Text)

        Dim seen = Dialogs.WhileShowing(Sub() f.UploadBTN.PerformClick(),
                                        Sub(d)
                                            Dim up = TryCast(d, GWUpload)
                                            If up Is Nothing Then d.Close() : Return
                                            ' The upload runs while its dialog is open; a timer
                                            ' polls every 100 ms until the close button reads
                                            ' &Close and then presses it, so WhileShowing can
                                            ' return.
                                            Dim t As New Timer With {.Interval = 100}
                                            AddHandler t.Tick, Sub()
                                                                   If up.CloseBTN.Text = "&Close" Then t.Stop() : up.CloseBTN.PerformClick()
                                                               End Sub
                                            t.Start()
                                        End Sub)
        Assert.Equal({"Upload"}, seen)
        Assert.Empty(f.BatchLVW.Items)
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(adams), "gwtosend.zip")))
        ' Single: exactly one job reached the service, Baker's having been removed.
        Dim job = Directory.GetDirectories(Path.Combine(data, "PrimaryServices", "firm42", "jobs")).Single()
        Dim stored = XElement.Load(Path.Combine(job, "job.xml"))
        Assert.Equal("ADAMS ANN", stored.Element("clientId").Value)
        Assert.Equal("POPULATE", stored.Element("type").Value)
        ' GW.CFG starts with the stored job id, the client's DorteMex folder and Pending, joined
        ' by ><.
        Assert.StartsWith(stored.Element("id").Value & "><" & Path.GetDirectoryName(adams) & "><Pending><",
                          File.ReadAllText(Path.Combine(DortemexStatus.dbfPath, "GW.CFG")))
        f.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' OpenForms changes as forms are disposed, so it is copied to a list first.
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        ' Killed only if still running, then waited on so the port is free before the next test
        ' starts its own service.
        If Not service.HasExited Then service.Kill()
        service.WaitForExit()
    End Sub
End Class
