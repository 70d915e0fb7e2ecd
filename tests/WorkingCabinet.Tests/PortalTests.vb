Imports System.IO
Imports System.Net.Sockets
Imports System.Xml.Linq
Imports DocumentManager

''' <summary>
''' The portal jobs through DDM's own menus against the service stand-in
''' on this project's port (app.config): the sample's account 100200 (Config.14) has the portal
''' "harbortax" (login pat); 1002 has none.
''' </summary>
Public Class PortalTests
    Implements IDisposable

    ''' <summary>
    ''' One fixed port for every test run. The field initialisers below run in declaration order, so
    ''' the port lock is held before the temporary folders are made or the service process is
    ''' started.
    ''' </summary>
    Private Const Port As Integer = 8762
    ' Runs of these tests share the port: one at a time on this machine, holding the port below it.
    Private ReadOnly portLock As TcpListener = TakeLock()
    ''' <summary>
    ''' Each test gets a new instance of this class, so each test gets its own copy of the tax
    ''' folders and its own service process.
    ''' </summary>
    Private ReadOnly tax As New Tax()
    ''' <summary>
    ''' Made beneath tax.Root as service\Portal. The service process is given its parent folder (see
    ''' New), and the upload test's GWAuthorize and PrimaryServices folders also go there.
    ''' </summary>
    Private ReadOnly portal As String = Directory.CreateDirectory(Path.Combine(tax.Root, "service", "Portal")).FullName
    Private ReadOnly service As Process
    Private ReadOnly ddm As DDM

    ''' <summary>
    ''' Binding Port - 1 on loopback acts as a machine-wide lock. A SocketException means another
    ''' run holds it, so this retries once a second, 600 times, about ten minutes.
    ''' </summary>
    Private Shared Function TakeLock() As TcpListener
        For i = 1 To 600
            Try
                Dim l As New TcpListener(Net.IPAddress.Loopback, Port - 1)
                l.Start()
                Return l
            Catch ex As SocketException
                Threading.Thread.Sleep(1000)
            End Try
        Next
        ' Reached only after all 600 attempts have failed.
        Throw New TimeoutException("port " & (Port - 1) & " stays taken")
    End Function

    ''' <summary>
    ''' The order matters: write the accounts, start the service and wait for its first line, clear
    ''' the synchronization context, and only then open the main form. Account 100200 has 1 MB of
    ''' space and preparer pat with password pw200; account 1002 has Domain '/NONE/'.
    ''' </summary>
    Public Sub New()
        File.WriteAllText(Path.Combine(portal, "accounts.xml"),
            "<Accounts><Account Number='100200' Domain='harbortax' SpaceMB='1' MaxFileKB='10240' ExcludedExts='mp3' ClientFolders='From Preparer,To Preparer'>" &
            "<Preparer Login='pat' Password='pw200' Folder='From Preparer'/></Account><Account Number='1002' Domain='/NONE/'/></Accounts>")
        service = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Tax.Out, "ServiceStandIn.exe") & """ " & Port & " """ & Path.GetDirectoryName(portal) & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' ReadLine blocks until the process prints its first line. Prefixing "" turns the Nothing
        ' returned when the output ends into an empty string, so StartsWith fails the check
        ' instead of throwing.
        If Not ("" & service.StandardOutput.ReadLine()).StartsWith("Listening") Then Throw New InvalidOperationException("the service stand-in did not start on port " & Port)
        ' The portal calls block the form's thread until the reply: no context to post it back to.
        WindowsFormsSynchronizationContext.AutoInstall = False
        ' Both steps are needed. AutoInstall = False stops controls created from now on from
        ' installing a context, and setting Nothing removes any context already installed on this
        ' thread.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        ' Shows the main form with the usual arguments: no client, the data and dbf paths, and
        ' preparer Pat Preparer.
        ddm = tax.Open()
        DDM.exeDir = tax.Root ' SCODES.DAT is kept beside the program
    End Sub

    ' Batch Upload (DorteMexBatch) hands the upload window its jobs as text records; each reaches
    ' the DorteMex service (the same stand-in) and is listed as uploaded.
    <Fact>
    Public Sub UploadWindowSendsTheTextRecordsJobs()
        ' The service's data root: the same folder the service process was started with.
        Dim data = Path.GetDirectoryName(portal)
        ' One pipe-separated line, ended by LF. Its firm42 and svc42 fields match the two names
        ' given to GWUpload below.
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(data, "GWAuthorize")).FullName, "accounts.txt"), "4242|pass42|firm42|svc42|0" & vbLf)
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(data, "PrimaryServices", "firm42")).FullName, "tokens"), "5")
        Dim zip = Path.Combine(tax.Root, "gwtosend.zip")
        File.WriteAllBytes(zip, {1, 2, 3})
        ' The first field, ADAMS ANN, is the name the window later lists in uploaded. The zip path
        ' written just above is also carried in this record.
        Dim up As New GWUpload("ADAMS ANN|CLIENTS\A\ADAMS ANN|2|" & zip & "|3| ", "firm42", "svc42")
        ' Windows other than the upload window are closed. For the upload window, a 100 ms Forms
        ' timer ticks on this thread during the modal loop. When the close button's text becomes
        ' "&Close", the timer stops itself and clicks it, which ends ShowDialog.
        Dim seen = Dialogs.WhileShowing(Sub() up.ShowDialog(), Sub(d)
                                                                   If d IsNot up Then d.Close() : Return
                                                                   Dim t As New Timer With {.Interval = 100}
                                                                   AddHandler t.Tick, Sub()
                                                                                          If up.CloseBTN.Text = "&Close" Then t.Stop() : up.CloseBTN.PerformClick()
                                                                                      End Sub
                                                                   t.Start()
                                                               End Sub)
        ' Seen holds every window title shown, so this also proves that no other window appeared.
        Assert.Equal({up.Text}, seen)
        Assert.Equal({"ADAMS ANN"}, up.uploaded)
        ' Single fails unless exactly one job folder was created.
        Dim job = Directory.GetDirectories(Path.Combine(data, "PrimaryServices", "firm42", "jobs")).Single()
        Assert.Equal("POPULATE", XElement.Load(Path.Combine(job, "job.xml")).Element("type").Value)
    End Sub

    ''' <summary>
    ''' Clean-up order: close the form, restore auto-install, stop the service unless a test already
    ''' killed it (GoToTheWebPortal does), then release the lock last. A waiting run therefore
    ''' cannot start until this run's service has exited.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ddm.Dispose()
        WindowsFormsSynchronizationContext.AutoInstall = True
        If Not service.HasExited Then service.Kill() : service.WaitForExit()
        portLock.Stop()
    End Sub

    ''' <summary>Does action, answering each window it opens with answer (after its own Load); gives their titles.</summary>
    Private Shared Function Run(action As Action, answer As Action(Of Form)) As List(Of String)
        ' BeginInvoke queues the answer on the window's message loop, so it runs only after the
        ' window's Load handler has finished.
        Return Dialogs.WhileShowing(action, Sub(d) d.BeginInvoke(Sub() answer(d)))
    End Function

    Private Function ClickLogIn(answer As Action(Of Form)) As List(Of String)
        ' Calls the private link handler directly, through reflection, with the label's first
        ' link, as a click on the label would.
        Dim m = GetType(DDM).GetMethod("LogInOutLink_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return Run(Sub() m.Invoke(ddm, {ddm.LogInOutLink, New LinkLabelLinkClickedEventArgs(ddm.LogInOutLink.Links(0))}), answer)
    End Function

    ''' <summary>
    ''' Answers the login window by typing the login and password and pressing OK; any other window
    ''' is simply closed.
    ''' </summary>
    Private Shared Function Typing(login As String, pwd As String) As Action(Of Form)
        Return Sub(d)
                   If TypeOf d Is UploadToPortal Then
                       Dim f = DirectCast(d, UploadToPortal)
                       f.UserNameTXT.Text = login
                       f.PasswordTXT.Text = pwd
                       f.OKBTN.PerformClick()
                       If f.Visible Then f.Close() ' a refusal leaves it open
                   Else
                       d.Close()
                   End If
               End Sub
    End Function

    ' A wrong login is refused; the right one logs in and is kept in SCODES.DAT with the
    ' account, as SFP.exe reads it (its key).
    <Fact>
    Public Sub LogInKeepsThePreparersLogin()
        ' A wrong password shows a window titled Login Failed.
        Assert.Contains("Login Failed", ClickLogIn(Typing("pat", "wrong")))
        ' Both capitalisations of the status are accepted by folding Logged Out into Logged out.
        Assert.Equal("Logged out", ddm.PortalLoginStatusLBL.Text.Replace("Logged Out", "Logged out"))
        ClickLogIn(Typing("pat", "pw200"))
        Assert.Equal("Logged In", ddm.PortalLoginStatusLBL.Text)
        ' The file is decrypted into memory with the given key, then read as ASCII XML. Its
        ' Preparer element must carry the name, login, password and account number.
        Using fs As New FileStream(Path.Combine(tax.Root, "SCODES.DAT"), FileMode.Open)
            Dim ms As New MemoryStream
            IMAPI2.Interop.FileEncryption.DecryptMemoryStream(fs, ms, "KEYPLACE")
            Dim p = XElement.Parse(Text.Encoding.ASCII.GetString(ms.ToArray())).Element("Preparer")
            Assert.Equal({"Pat Preparer", "pat", "pw200", "100200"}, {p.@name, p.@login, p.@pwd, p.@acctnum})
        End Using
    End Sub

    ' A client without a portal gets one (Create New), the file goes to the folder picked
    ' and the .dat logs it; files beyond the portal's space left are not sent.
    <Fact>
    Public Sub UploadToANewClientPortal()
        ClickLogIn(Typing("pat", "pw200"))
        ' DoEvents lets the selection's pending messages run, so the list view shows the client's
        ' files before W2 is selected.
        ddm.DdmTree1.SelectedNode = ddm.DdmTree1.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("ADAMS"))
        Application.DoEvents()
        ddm.DdmListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "W2").Selected = True
        Dim result = ""
        ' Each window in the chain is answered by its type: the client list presses Create, the
        ' create form gets an email, the folder list picks From Preparer, and the result label is
        ' read. Anything else is closed.
        Run(Sub() ddm.ClientUploadTSMI.PerformClick(),
            Sub(d)
                If TypeOf d Is PortalClientList Then
                    DirectCast(d, PortalClientList).CreateBTN.PerformClick()
                ElseIf TypeOf d Is CreateClientPortal Then
                    DirectCast(d, CreateClientPortal).EmailTXT.Text = "ann@example.com"
                    DirectCast(d, CreateClientPortal).OKBTN.PerformClick()
                ElseIf TypeOf d Is PortalFolderList Then
                    Dim f = DirectCast(d, PortalFolderList)
                    f.FoldersTVW.ExpandAll()
                    f.FoldersTVW.SelectedNode = f.FoldersTVW.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "From Preparer")
                    f.UploadBTN.PerformClick()
                ElseIf TypeOf d Is UploadResult Then
                    result = DirectCast(d, UploadResult).UpLoadResultLBL.Text
                    d.Close()
                Else
                    d.Close()
                End If
            End Sub)
        Assert.Equal("OK", result)
        ' Single fails unless exactly one client portal folder was created.
        Dim clientDir = Directory.GetDirectories(Path.Combine(portal, "harbortax", "Users", "Clients")).Single()
        Assert.Equal(File.ReadAllBytes(Path.Combine(tax.Docs(Tax.Adams), "W2.pdf")), File.ReadAllBytes(Path.Combine(clientDir, "From Preparer", "W2.pdf")))
        Assert.Contains("Uploaded to Portal", File.ReadAllText(Path.Combine(tax.Docs(Tax.Adams), "W2.dat")))

        ' New Byte(1024 * 1024) has upper bound 1048576, so the file is 1048577 bytes. That is one
        ' byte more than the account's 1 MB, so it cannot fit.
        File.WriteAllBytes(Path.Combine(tax.Docs(Tax.Adams), "big.pdf"), New Byte(1024 * 1024) {})
        ' Reloads the list so the new file appears as "big".
        ddm.DdmListView1.ShowFiles(ddm.DdmTree1.getPathFromNode(ddm.DdmTree1.SelectedNode))
        ddm.DdmListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "big").Selected = True
        ' Every window is closed; only its title is checked.
        Assert.Contains("Portal Storage Exceeded", Run(Sub() ddm.ClientUploadTSMI.PerformClick(), Sub(d) d.Close()))
    End Sub

    ''' <summary>
    ''' ExpandAll first so that every node exists. FullPath joins node texts with the tree's
    ''' PathSeparator, which is "\" by default, hence paths such as "Public\Forms".
    ''' </summary>
    Private Shared Sub Pick(tree As TreeView, fullPath As String)
        tree.ExpandAll()
        tree.SelectedNode = Flat(tree.Nodes).First(Function(n) n.FullPath = fullPath)
    End Sub

    Private Shared Function Flat(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Depth-first, parent before children, so First finds the shallowest match along each
        ' branch. First throws when no node matches.
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(Flat(n.Nodes)))
    End Function

    ' A login kept in SCODES.DAT (by SFP.exe or an earlier session) logs in without
    ' asking; Log Out forgets it, so the next Log In asks.
    <Fact>
    Public Sub KeptLoginLogsInUntilLogOut()
        ' A VB statement cannot begin with New, so Call is used. The entry is keyed by the current
        ' preparer name, which is what the login looks up.
        Call New PreparerSFPXML().AddSFPPreparer(New SFPPreparer(DDM.preparerName, "pat", "pw200", "100200"))
        ' With a kept login no window is expected; any that does appear is closed.
        ClickLogIn(Sub(d) d.Close())
        Assert.Equal("Logged In", ddm.PortalLoginStatusLBL.Text)
        ' The second click, made while logged in, logs out and removes the kept entry.
        ClickLogIn(Sub(d) d.Close())
        Assert.Null(New PreparerSFPXML().LookupSFPPreparer(DDM.preparerName))
        ' After logout nothing is kept, so the login window (titled Portal Login) appears.
        Assert.Contains("Portal Login", ClickLogIn(Sub(d) d.Close()))
        Assert.NotEqual("Logged In", ddm.PortalLoginStatusLBL.Text)
    End Sub

    ' Upload to a public folder (after the warning, which asks nothing) and to a private one.
    <Fact>
    Public Sub UploadToPublicAndPrivateFolders()
        ClickLogIn(Typing("pat", "pw200"))
        ' Raises the account's space from 1 MB to 10 MB. The folders are created only after the
        ' login.
        File.WriteAllText(Path.Combine(portal, "accounts.xml"), File.ReadAllText(Path.Combine(portal, "accounts.xml")).Replace("SpaceMB='1'", "SpaceMB='10'"))
        For Each f In {"Public/Forms", "Private/Staff"}
            Directory.CreateDirectory(Path.Combine(portal, "harbortax", f))
        Next
        ddm.DdmTree1.SelectedNode = ddm.DdmTree1.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("ADAMS"))
        Application.DoEvents()
        ddm.DdmListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "W2").Selected = True
        ' The warning window before the public folders is closed by the Else branch. The folder
        ' window then picks Public\Forms and uploads.
        Dim seen = Run(Sub() ddm.PublicUploadTSMI.PerformClick(),
            Sub(d)
                If TypeOf d Is PortalPublicFolders Then
                    Pick(DirectCast(d, PortalPublicFolders).FoldersTVW, "Public\Forms")
                    DirectCast(d, PortalPublicFolders).UploadBTN.PerformClick()
                Else
                    d.Close()
                End If
            End Sub)
        Assert.Contains("Public Folders", seen)
        Run(Sub() ddm.PrivateUploadTSMI.PerformClick(),
            Sub(d)
                If TypeOf d Is PortalPrivateFolders Then
                    Pick(DirectCast(d, PortalPrivateFolders).FoldersTVW, "Private\Staff")
                    DirectCast(d, PortalPrivateFolders).UploadBTN.PerformClick()
                Else
                    d.Close()
                End If
            End Sub)
        ' Both copies must be byte-for-byte equal to the client's W2.pdf.
        For Each f In {"Public/Forms/W2.pdf", "Private/Staff/W2.pdf"}
            Assert.Equal(File.ReadAllBytes(Path.Combine(tax.Docs(Tax.Adams), "W2.pdf")), File.ReadAllBytes(Path.Combine(portal, "harbortax", f)))
        Next
    End Sub

    ' A client's files, and a public and a private file, come down into the selected
    ' folder, logged in already (a name already there gets (0), one without an extension too).
    <Fact>
    Public Sub DownloadClientPublicAndPrivateFiles()
        ClickLogIn(Typing("pat", "pw200"))
        ddm.DdmTree1.SelectedNode = ddm.DdmTree1.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("ADAMS"))
        Application.DoEvents()
        Dim client = ddm.DdmTree1.selectedClientFolder
        ' Adds a Client element to account 100200 that ties ID 1 to this client's folder name.
        File.WriteAllText(Path.Combine(portal, "accounts.xml"), File.ReadAllText(Path.Combine(portal, "accounts.xml")).Replace("</Account>", "<Client ID='1' Portal='" & client & "'/></Account>"))
        ' Each file's content is its own relative path, so each assertion can tell which portal
        ' file arrived.
        For Each f In {"Users/Clients/" & client & "/To Preparer/W2.pdf", "Public/Forms/Checklist.txt", "Private/Staff/Hours"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(portal, "harbortax", f)))
            File.WriteAllText(Path.Combine(portal, "harbortax", f), f)
        Next
        Dim here = ddm.DdmTree1.getPathFromNode(ddm.DdmTree1.SelectedNode)
        ' A file named Hours already exists here, so the private download must be renamed
        ' Hours(0): the suffix is added even without an extension.
        File.WriteAllText(Path.Combine(here, "Hours"), "kept")
        ' The folder window gets Public\Forms for the public menu and Private\Staff otherwise. The
        ' first listed file is downloaded. A DownloadFromPortal window is neither answered nor
        ' closed.
        For Each menu In {ddm.ClientDownloadTSMI, ddm.PublicDownloadTSMI, ddm.PrivateDownloadTSMI}
            Run(Sub() menu.PerformClick(),
                Sub(d)
                    If TypeOf d Is PortalDownloadFolders Then
                        Pick(DirectCast(d, PortalDownloadFolders).FoldersTVW, If(menu Is ddm.PublicDownloadTSMI, "Public\Forms", "Private\Staff"))
                        DirectCast(d, PortalDownloadFolders).UploadBTN.PerformClick()
                    ElseIf TypeOf d Is DownloadFilesList Then
                        DirectCast(d, DownloadFilesList).FolderLVW.Items(0).Selected = True
                        DirectCast(d, DownloadFilesList).DownloadBTN.PerformClick()
                    ElseIf TypeOf d Is DownloadFromPortal Then
                    Else
                        d.Close()
                    End If
                End Sub)
        Next
        ' The client's W2.pdf is already in this folder, so the downloaded copy arrives as
        ' W2(0).pdf.
        Assert.Equal("Users/Clients/" & client & "/To Preparer/W2.pdf", File.ReadAllText(Path.Combine(here, "W2(0).pdf")))
        Assert.Equal("Public/Forms/Checklist.txt", File.ReadAllText(Path.Combine(here, "Checklist.txt")))
        Assert.Equal("Private/Staff/Hours", File.ReadAllText(Path.Combine(here, "Hours(0)")))
    End Sub

    ' The web portal opens in the browser at the account's domain; an account without a
    ' portal gets the Account Error message, whose link opens too; a service that does not answer is named.
    <Fact>
    Public Sub GoToTheWebPortal()
        ' Opening goes through xdg-open, whose arguments are written to the log that tax.Opened
        ' reads.
        ddm.GoToWebPortalToolStripMenuItem.PerformClick()
        Assert.Contains("harbortax.secureFilePro.com/portal/login.aspx", String.Join(" ", tax.Opened()))
        ' Account 1002 has Domain '/NONE/' in the accounts file.
        DDM.acctNum = "1002"
        Assert.Contains("Account Error", Run(Sub() ddm.GoToWebPortalToolStripMenuItem.PerformClick(),
            Sub(d)
                Dim link = All(d).OfType(Of LinkLabel)().First()
                ' Invokes the message's private link handler on its first LinkLabel, then closes
                ' the window.
                d.GetType().GetMethod("SFPLink_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, {link, New LinkLabelLinkClickedEventArgs(link.Links(0))})
                d.Close()
            End Sub))
        ' The expected text is read from a new message built for 1002. That text must appear among
        ' the opened arguments.
        Assert.Contains(All(New BadAccountMessage("1002")).OfType(Of LinkLabel)().First().Text, tax.Opened())
        DDM.acctNum = "100200"
        ' With the service stopped, the next login shows a Login Error window. Dispose then skips
        ' Kill because HasExited is true.
        service.Kill()
        service.WaitForExit()
        Assert.Contains("Login Error", ClickLogIn(Typing("pat", "pw200")))
    End Sub
End Class
