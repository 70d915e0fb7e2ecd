Imports System.IO
Imports System.Net.Sockets
Imports System.Xml.Linq
Imports DocumentManager

''' <summary>
''' The portal jobs through DDM's own menus against the service stand-in
''' on this project's port (app.config): account 1001 (portal "harbortax", login jdoe) and 1002
''' without a portal. Web addresses go to a stand-in xdg-open first on PATH that writes them down.
''' </summary>
Public Class PortalTests
    Implements IDisposable

    Private Const Port As Integer = 8761
    Private ReadOnly cab As New Cabinet()
    Private ReadOnly portal As String = Directory.CreateDirectory(Path.Combine(cab.Root, "service", "Portal")).FullName
    Private ReadOnly opened As String = Path.Combine(cab.Root, "opened.txt")
    Private ReadOnly oldPath As String = Environment.GetEnvironmentVariable("PATH")
    Private service As Process
    Private ReadOnly ddm As DDM
    Private Const Adams As String = "CLIENTS\A\Adams, Ann (1234)\Tax\2014"

    ' Runs of these tests share the port: one at a time on this machine, holding the port below it.
    Private ReadOnly portLock As TcpListener = TakeLock()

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
        Throw New TimeoutException("port " & (Port - 1) & " stays taken")
    End Function

    Public Sub New()
        File.WriteAllText(Path.Combine(portal, "accounts.xml"),
            "<Accounts><Account Number='1001' Domain='harbortax' SpaceMB='100' MaxFileKB='10240' ExcludedExts='mp3' ClientFolders='From Preparer,To Preparer'>" &
            "<Preparer Login='jdoe' Password='pw1001' Folder='From Preparer'/></Account><Account Number='1002' Domain='/NONE/'/></Accounts>")
        For Each f In {"Public/Forms/Checklist.txt", "Private/Staff/Hours"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(portal, "harbortax", f)))
            File.WriteAllText(Path.Combine(portal, "harbortax", f), f)
        Next
        Dim bin = Directory.CreateDirectory(Path.Combine(cab.Root, "bin")).FullName
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        StartService()
        ' The portal calls block the form's thread until the reply: no context to post it back to.
        WindowsFormsSynchronizationContext.AutoInstall = False
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        ddm = cab.Open()
        ddm.preparerName = "Pat Preparer"
    End Sub

    Private Sub StartService()
        service = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Cabinet.Out, "ServiceStandIn.exe") & """ " & Port & " """ & Path.GetDirectoryName(portal) & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        If Not ("" & service.StandardOutput.ReadLine()).StartsWith("Listening") Then Throw New InvalidOperationException("the service stand-in did not start on port " & Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ddm.Dispose()
        WindowsFormsSynchronizationContext.AutoInstall = True
        Environment.SetEnvironmentVariable("PATH", oldPath)
        If service IsNot Nothing AndAlso Not service.HasExited Then service.Kill() : service.WaitForExit()
        portLock.Stop()
    End Sub

    Private Shared Function Press(name As String) As Action(Of Form)
        Return Sub(d) All(d).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = name).PerformClick()
    End Function

    Private Shared Sub Pick(tree As TreeView, fullPath As String)
        tree.ExpandAll()
        tree.SelectedNode = Flatten(tree.Nodes).First(Function(n) n.FullPath = fullPath)
    End Sub

    Private Shared Function Flatten(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(Flatten(n.Nodes)))
    End Function

    Private Sub SelectDocument(treePath As String, name As String)
        cab.Node(ddm, treePath)
        ddm.DdmListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name).Selected = True
    End Sub

    ''' <summary>Does action, answering each window it opens (and those that opens) with answer; gives their titles.</summary>
    Private Shared Function Run(action As Action, answer As Action(Of Form)) As List(Of String)
        Return Dialogs.WhileShowing(action, Sub(d) d.BeginInvoke(Sub() answer(d)))
    End Function

    Private Function ClickLogIn(answer As Action(Of Form)) As List(Of String)
        Dim m = GetType(DDM).GetMethod("LogInOutLink_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return Run(Sub() m.Invoke(ddm, {ddm.LogInOutLink, New LinkLabelLinkClickedEventArgs(ddm.LogInOutLink.Links(0))}), answer)
    End Function

    Private Shared Function Typing(login As String, pwd As String) As Action(Of Form)
        Return Sub(d)
                   If TypeOf d Is UploadToPortal Then
                       Dim f = DirectCast(d, UploadToPortal)
                       f.UserNameTXT.Text = login
                       f.PasswordTXT.Text = pwd
                       f.OKBTN.PerformClick()
                       If f.Visible Then f.Close() ' a refusal leaves it open
                   ElseIf TypeOf d Is DownloadFromPortal Then
                       Dim f = DirectCast(d, DownloadFromPortal)
                       f.UserNameTXT.Text = login
                       f.PasswordTXT.Text = pwd
                       f.OKBTN.PerformClick()
                       If f.Visible Then f.Close() ' a refusal leaves it open
                   Else
                       d.Close()
                   End If
               End Sub
    End Function

    ''' <summary>The logins SCODES.DAT holds, read as SFP.exe reads it (its key, Rijndael).</summary>
    Private Function StoredLogins() As XElement
        Using fs As New FileStream(Path.Combine(cab.Prog, "SCODES.DAT"), FileMode.Open)
            Dim ms As New MemoryStream
            IMAPI2.Interop.FileEncryption.DecryptMemoryStream(fs, ms, "KEYPLACE")
            Return XElement.Parse(Text.Encoding.ASCII.GetString(ms.ToArray()))
        End Using
    End Function

    ' A wrong login is refused and nothing is kept; the right one logs in and is kept in
    ' SCODES.DAT (with the account from PtchMgr12.INI) for SFP.exe; after Log Out, Log In takes
    ' the kept login without asking.
    <Fact>
    Public Sub LogInKeepsThePreparersLogin()
        Dim seen = ClickLogIn(Typing("jdoe", "wrong"))
        Assert.Contains("Login Failed", seen)
        Assert.Equal("Logged out", ddm.PortalLoginStatusLBL.Text)
        Assert.False(File.Exists(Path.Combine(cab.Prog, "SCODES.DAT")) AndAlso StoredLogins().Elements().Any())

        ClickLogIn(Typing("jdoe", "pw1001"))
        Assert.Equal("Logged In", ddm.PortalLoginStatusLBL.Text)
        Dim p = StoredLogins().Element("Preparer")
        Assert.Equal({"Pat Preparer", "jdoe", "pw1001", "1001"}, {p.@name, p.@login, p.@pwd, p.@acctnum})

        ClickLogIn(Sub(d) d.Close())
        Assert.Equal("Logged out", ddm.PortalLoginStatusLBL.Text)
        seen = ClickLogIn(Sub(d) d.Close())
        Assert.Equal("Logged In", ddm.PortalLoginStatusLBL.Text)
    End Sub

    ' The login's checks: account 0 asks for a valid one; a service that does not answer is named.
    <Fact>
    Public Sub NoAccountNumberAndServiceDown()
        File.WriteAllText(Path.Combine(cab.Prog, "PtchMgr12.INI"), "[PatchManager]" & vbCrLf & "ACCT=0" & vbCrLf)
        Assert.Contains("No Account Number", ClickLogIn(Typing("jdoe", "pw1001")))
        File.WriteAllText(Path.Combine(cab.Prog, "PtchMgr12.INI"), "[PatchManager]" & vbCrLf & "ACCT=1001" & vbCrLf)
        service.Kill()
        service.WaitForExit()
        Assert.Contains("Login Error", ClickLogIn(Typing("jdoe", "pw1001")))
        Assert.Equal("Logged out", ddm.PortalLoginStatusLBL.Text)
    End Sub

    ' Upload to a client that has no portal yet: Create New makes it, the file goes to the
    ' folder picked, the results show, the .dat logs it.
    ' A type the portal refuses is not sent.
    <Fact>
    Public Sub UploadToANewClientPortal()
        ClickLogIn(Typing("jdoe", "pw1001"))
        SelectDocument(Adams, "W-2 Acme Corp")
        Dim result = ""
        Dim seen = Run(Sub() ddm.ClientUploadTSMI.PerformClick(),
            Sub(d)
                If TypeOf d Is PortalClientList Then
                    DirectCast(d, PortalClientList).CreateBTN.PerformClick()
                ElseIf TypeOf d Is CreateClientPortal Then
                    DirectCast(d, CreateClientPortal).EmailTXT.Text = "ann@example.com"
                    DirectCast(d, CreateClientPortal).OKBTN.PerformClick()
                ElseIf TypeOf d Is PortalFolderList Then
                    Dim f = DirectCast(d, PortalFolderList)
                    Pick(f.FoldersTVW, "Adams, Ann (1234)\From Preparer")
                    f.UploadBTN.PerformClick()
                ElseIf TypeOf d Is UploadResult Then
                    result = DirectCast(d, UploadResult).UpLoadResultLBL.Text
                    d.Close()
                Else
                    d.Close()
                End If
            End Sub)
        Assert.Equal("OK", result)
        Dim clientDir = Path.Combine(portal, "harbortax", "Users", "Clients", "Adams, Ann (1234)")
        Assert.Equal(File.ReadAllBytes(Path.Combine(cab.Data, "CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014", "W-2 Acme Corp.pdf")),
                     File.ReadAllBytes(Path.Combine(clientDir, "From Preparer", "W-2 Acme Corp.pdf")))
        Assert.Contains("ann@example.com", File.ReadAllText(Path.Combine(portal, "accounts.xml")))
        Assert.Contains("Uploaded to Portal", File.ReadAllText(Path.Combine(cab.Data, "CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014", "W-2 Acme Corp.dat")))

        Dim song = Path.Combine(cab.Data, "CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014", "memo.mp3")
        File.WriteAllText(song, "not music")
        ddm.DdmListView1.ShowFiles(ddm.DdmTree1.getPathFromNode(ddm.DdmTree1.SelectedNode))
        SelectDocument(Adams, "memo")
        Assert.Contains("Excluded File Type", Run(Sub() ddm.ClientUploadTSMI.PerformClick(), Sub(d) d.Close()))
        Assert.False(File.Exists(Path.Combine(clientDir, "From Preparer", "memo.mp3")))
    End Sub

    ' Upload to a public folder (after the warning) and to a private one; with under a tenth of
    ' the portal's space left the result warns.
    <Fact>
    Public Sub UploadToPublicAndPrivateFolders()
        ClickLogIn(Typing("jdoe", "pw1001"))
        SelectDocument(Adams, "1099-B Brokerage")
        Dim seen = Run(Sub() ddm.PublicUploadTSMI.PerformClick(),
            Sub(d)
                If TypeOf d Is PortalPublicFolders Then
                    Pick(DirectCast(d, PortalPublicFolders).FoldersTVW, "Public\Forms")
                    DirectCast(d, PortalPublicFolders).UploadBTN.PerformClick()
                ElseIf d.Text = "Public Folders" Then
                    Press("Yes")(d)
                Else
                    d.Close()
                End If
            End Sub)
        Assert.Contains("Public Folders", seen)
        Assert.True(File.Exists(Path.Combine(portal, "harbortax", "Public", "Forms", "1099-B Brokerage.pdf")))

        File.WriteAllText(Path.Combine(portal, "accounts.xml"), File.ReadAllText(Path.Combine(portal, "accounts.xml")).Replace("SpaceMB='100'", "SpaceMB='1100'"))
        Using used As New FileStream(Path.Combine(portal, "harbortax", "Private", "archive.bin"), FileMode.Create)
            used.SetLength(1000L * 1024 * 1024)   ' sparse: 99 MB of 1100 are left
        End Using
        Dim size = "", warned = False
        Run(Sub() ddm.PrivateUploadTSMI.PerformClick(),
            Sub(d)
                If TypeOf d Is PortalPrivateFolders Then
                    Pick(DirectCast(d, PortalPrivateFolders).FoldersTVW, "Private\Staff")
                    DirectCast(d, PortalPrivateFolders).UploadBTN.PerformClick()
                ElseIf TypeOf d Is UploadResult Then
                    size = DirectCast(d, UploadResult).SizeLBL.Text
                    warned = DirectCast(d, UploadResult).SpaceWarningLBL.Visible
                    d.Close()
                Else
                    d.Close()
                End If
            End Sub)
        Assert.True(File.Exists(Path.Combine(portal, "harbortax", "Private", "Staff", "1099-B Brokerage.pdf")))
        Assert.Equal("99MB of 1.07GB available.", size)
        Assert.True(warned)
    End Sub

    ' Download a client's files, and a public and a private file, into the selected
    ' folder; the saved login logs in on its own. A name already there without an extension
    ' gets (0).
    <Fact>
    Public Sub DownloadClientPublicAndPrivateFiles()
        ClickLogIn(Typing("jdoe", "pw1001"))
        ClickLogIn(Sub(d) d.Close()) ' log out: the next download logs in with the kept login
        Dim toPreparer = Directory.CreateDirectory(Path.Combine(portal, "harbortax", "Users", "Clients", "Adams, Ann (1234)", "To Preparer")).FullName
        File.WriteAllText(Path.Combine(toPreparer, "Receipts.txt"), "receipts")
        File.WriteAllText(Path.Combine(cab.Data, "CLIENTS", "A", "Adams, Ann (1234)", "Adams, Ann (1234).ddmpsp"), "buffer")
        cab.Node(ddm, Adams)
        Dim seen = Run(Sub() ddm.ClientDownloadTSMI.PerformClick(),
            Sub(d)
                If TypeOf d Is DownloadFilesList Then
                    Dim f = DirectCast(d, DownloadFilesList)
                    f.FolderLVW.Items(0).Selected = True
                    f.DownloadBTN.PerformClick()
                Else
                    d.Close()
                End If
            End Sub)
        Assert.Contains("File Downloaded", seen)
        Dim here = Path.Combine(cab.Data, "CLIENTS", "A", "Adams, Ann (1234)", "Tax", "2014")
        Assert.Equal("receipts", File.ReadAllText(Path.Combine(here, "Receipts.txt")))

        File.WriteAllText(Path.Combine(here, "Hours"), "kept")
        For Each kind In {"Public\Forms", "Private\Staff"}
            Dim menu = If(kind.StartsWith("Public"), ddm.PublicDownloadTSMI, ddm.PrivateDownloadTSMI)
            Run(Sub() menu.PerformClick(),
                Sub(d)
                    If TypeOf d Is PortalDownloadFolders Then
                        Pick(DirectCast(d, PortalDownloadFolders).FoldersTVW, kind)
                        DirectCast(d, PortalDownloadFolders).UploadBTN.PerformClick()
                    ElseIf TypeOf d Is DownloadFilesList Then
                        DirectCast(d, DownloadFilesList).FolderLVW.Items(0).Selected = True
                        DirectCast(d, DownloadFilesList).DownloadBTN.PerformClick()
                    Else
                        d.Close()
                    End If
                End Sub)
        Next
        Assert.Equal("Public/Forms/Checklist.txt", File.ReadAllText(Path.Combine(here, "Checklist.txt")))
        Assert.Equal("Private/Staff/Hours", File.ReadAllText(Path.Combine(here, "Hours(0)")))
    End Sub

    ' The web portal opens in the browser at the account's domain; an account without a
    ' portal gets the Account Error message instead.
    <Fact>
    Public Sub GoToTheWebPortal()
        ddm.GoToWebPortalToolStripMenuItem.PerformClick()
        Pump(Function() File.Exists(opened), 5)
        Assert.Contains("harbortax.fileportal.example/portal/login.aspx", File.ReadAllText(opened))
        File.WriteAllText(Path.Combine(cab.Prog, "PtchMgr12.INI"), "[PatchManager]" & vbCrLf & "ACCT=1002" & vbCrLf)
        Assert.Contains("Account Error", Run(Sub() ddm.GoToWebPortalToolStripMenuItem.PerformClick(), Sub(d) d.Close()))
    End Sub
End Class
