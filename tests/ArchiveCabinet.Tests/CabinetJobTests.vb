Imports System.IO
Imports DocumentManager

''' <summary>
''' The cabinet jobs: scan, Copy to CD, add a client, the client
''' folder template and Setup > Options, through DDM's menus with the stand-ins.
''' </summary>
Public Class CabinetJobTests
    Implements IDisposable

    Private ReadOnly cab As New Cabinet()
    Private ReadOnly ddm As DDM = cab.Open()
    Private Const Policies As String = "OFFICE\Policies\2014"

    Public Sub Dispose() Implements IDisposable.Dispose
        ddm.Dispose()
    End Sub

    Private Function Folder(treePath As String) As String
        Return Path.Combine(cab.Data, treePath.Replace("\", Path.DirectorySeparatorChar))
    End Function

    Private Shared Function Find(Of T As Control)(d As Control, text As String) As T
        Return All(d).OfType(Of T)().First(Function(c) c.Text.Replace("&", "") = text)
    End Function

    ' A client's folder goes under its letter in the CLIENTS cabinet, with the subfolders
    ' DDMFLDRS.CFG lists, and is selected.
    <Fact>
    Public Sub AddAClient()
        Dialogs.WhileShowing(Sub() ddm.AddClientBTN.PerformClick(),
                             Sub(d)
                                 Dim f = DirectCast(d, AddNewClient)
                                 f.LastNameTXT.Text = "Cole"
                                 f.FirstNameTXT.Text = "Cy"
                                 f.SSNTXT.Text = "5678"
                                 f.AddBTN.PerformClick()
                             End Sub)
        Assert.True(Directory.Exists(Path.Combine(cab.Data, "CLIENTS", "C", "Cole, Cy (5678)", "Tax", "2014")))
        Assert.Equal("CLIENTS\C\Cole, Cy (5678)", ddm.DdmTree1.SelectedNode.FullPath)
        ' A name typed with a leading space goes under its first letter.
        Dialogs.WhileShowing(Sub() ddm.AddClientBTN.PerformClick(),
                             Sub(d)
                                 Dim f = DirectCast(d, AddNewClient)
                                 f.EntityTXT.Text = " Elm Trust"
                                 f.SSNTXT.Text = "3456"
                                 f.AddBTN.PerformClick()
                             End Sub)
        Assert.True(Directory.Exists(Path.Combine(cab.Data, "CLIENTS", "E", "Elm Trust (3456)")))
    End Sub

    ' A folder added to the client template is saved in DDMFLDRS.CFG, and the next client
    ' gets it; "Add custom folders to each client now" hands the data path to fldrmgr.exe beside the program.
    <Fact>
    Public Sub ClientFolderTemplate()
        File.Copy(Path.Combine(Cabinet.Out, "fldrmgr.exe"), Path.Combine(cab.Prog, "fldrmgr.exe"))
        Dialogs.WhileShowing(Sub() ddm.CustomFoldersToolStripMenuItem.PerformClick(),
                             Sub(d)
                                 Dim f = DirectCast(d, TreeFolderSetup)
                                 f.CustTree.SelectedNode = f.CustTree.Nodes(0)
                                 Dialogs.WhileShowing(Sub() f.AddBTN.PerformClick(), Typing("Letters"))
                                 f.AddAllCHK.Checked = True
                                 f.SaveBTN.PerformClick()
                             End Sub)
        Assert.Contains("DDMROOTCLIENTNAMEDDM\Letters" & vbCrLf, File.ReadAllText(Path.Combine(cab.Data, "DDMFLDRS.CFG")))
        Dim log = Path.Combine(cab.Prog, "fldrmgr.log")
        Pump(Function() File.Exists(log))
        Assert.Equal({"""CUSTOMFOLDER"" """ & cab.Data & "/"" ""2014"""}, File.ReadAllLines(log))
        Dialogs.WhileShowing(Sub() ddm.AddClientBTN.PerformClick(),
                             Sub(d)
                                 Dim f = DirectCast(d, AddNewClient)
                                 f.EntityTXT.Text = "Dune Trust"
                                 f.SSNTXT.Text = "9012"
                                 f.AddBTN.PerformClick()
                             End Sub)
        Assert.True(Directory.Exists(Path.Combine(cab.Data, "CLIENTS", "D", "Dune Trust (9012)", "Letters")))
    End Sub

    ' Setup > Options > Secure IDs hands the data path to FLDRMGR.EXE beside the program, which
    ' runs on.
    <Fact>
    Public Sub SecureIDs()
        File.Copy(Path.Combine(Cabinet.Out, "FLDRMGR.EXE"), Path.Combine(cab.Prog, "FLDRMGR.EXE"))
        Dialogs.WhileShowing(Sub() ddm.OptionToolStripMenuItem.PerformClick(),
                             Sub(d)
                                 DirectCast(d, SetupOptions).SecureIDBtn.PerformClick()
                                 d.Close()
                             End Sub)
        Dim log = Path.Combine(cab.Prog, "FLDRMGR.log")
        Pump(Function() File.Exists(log))
        Assert.Equal({"""OBFUSCATESSN"" """ & cab.Data & "/"" ""1"" ""1"""}, File.ReadAllLines(log))
        Assert.True(ddm.Visible)
    End Sub

    ' Setup > Options (menu clicks; Save) in the program: the account numbers and the
    ' scanner interface go back to their INI files, and the common names and the status list are
    ' rewritten beside the program with CrLf lines, which the lists split on.
    <Fact>
    Public Sub SetupOptionsSaves()
        File.WriteAllText(Path.Combine(cab.Prog, "PtchMgr12.INI"), "[PatchManager]" & vbCrLf & "ACCT=1001" & vbCrLf & "EFIN=123456" & vbCrLf)
        ddm.Dispose()
        Pump(Function() False, 1) ' this process's own window goes first
        Using p As New Program(cab)
            Dim options = ""
            Dim w = p.Window
            For i = 1 To 6
                ' A busy machine may draw the menu late: the clicks are tried again.
                Program.XDoTool("mousemove --window " & w & " 85 14 click 1")
                Threading.Thread.Sleep(1000 * i)
                Program.XDoTool("mousemove --window " & w & " 100 38 click 1")
                Threading.Thread.Sleep(1500)
                options = Program.XDoTool("search --onlyvisible --pid " & p.Proc.Id & " --name ""Document Manager Options""").Trim()
                If options <> "" Then Exit For
                Program.XDoTool("key Escape")
            Next
            Assert.NotEqual("", options)
            Threading.Thread.Sleep(1000)
            Program.XDoTool("key Return") ' Save is the dialog's AcceptButton
            Pump(Function() File.ReadAllText(Path.Combine(cab.Prog, "common.txt")).StartsWith("Add Common"), 10)
            p.ExitByMenu()
        End Using
        Assert.Contains("ACCT=1001", File.ReadAllText(Path.Combine(cab.Prog, "PtchMgr12.INI")))
        Assert.Contains("EFIN=123456", File.ReadAllText(Path.Combine(cab.Prog, "PtchMgr12.INI")))
        Assert.Contains("Scan Interface=1", File.ReadAllText(Path.Combine(cab.Prog, "DMSSetup.INI")))
        Assert.StartsWith("Add Common Document Names on separate lines then Save+Close this file." & vbCrLf, File.ReadAllText(Path.Combine(cab.Prog, "common.txt")))
        Assert.Equal("Received" & vbCrLf & "In Progress" & vbCrLf & "Reviewed" & vbCrLf & "Signed" & vbCrLf & "Filed" & vbCrLf, File.ReadAllText(Path.Combine(cab.Prog, "DocumentStatus.txt")))
    End Sub

    ' Copy to CD puts the selected files on the disc (the IMAPI2 stand-in's folder) and
    ' removes its burn folder.
    <Fact>
    Public Sub CopyToCD()
        Dim disc = Path.Combine(cab.Root, "disc")
        Environment.SetEnvironmentVariable("IMAPI2_DISC_FOLDER", disc)
        Try
            cab.Node(ddm, Policies)
            ddm.DdmListView1.Items(0).Selected = True
            Dim shown = Dialogs.WhileShowing(Sub() ddm.CopyToCDToolStripMenuItem.PerformClick(), Sub(d) d.Close())
            Assert.Empty(shown)
            Assert.True(File.Exists(Path.Combine(disc, "Office policy.txt")))
            Assert.False(Directory.Exists(Path.Combine(Folder(Policies), "DDMTempBurnFolder")))
        Finally
            Environment.SetEnvironmentVariable("IMAPI2_DISC_FOLDER", Nothing)
        End Try
    End Sub

    ' A flatbed scan makes a new PDF in the folder; a feeder scan appended to a PDF adds
    ' its pages.
    <Fact>
    Public Sub ScanToAFolderAndAppend()
        cab.Node(ddm, Policies)
        ddm.DdmListView1.Items(0).Selected = True
        Dialogs.WhileShowing(Sub() ddm.TSB_USE_SCANNER_BED.PerformClick(),
                             Sub(d)
                                 If d.Text <> "Scan Input" Then d.Close() : Return
                                 Find(Of ComboBox)(d, "").Text = "Lease"
                                 Find(Of RadioButton)(d, ".PDF").Checked = True
                                 Find(Of Button)(d, "Scan").PerformClick()
                             End Sub)
        Dim lease = Path.Combine(Folder(Policies), "Lease.pdf")
        Assert.True(File.Exists(lease))
        Assert.Contains(ddm.DdmListView1.Items.Cast(Of ListViewItem)(), Function(i) i.Text = "Lease")
        Dim pages = PdfSharp.Pdf.IO.PdfReader.Open(lease, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount

        For Each i As ListViewItem In ddm.DdmListView1.Items
            i.Selected = i.Text = "Lease"
        Next
        Dialogs.WhileShowing(Sub() ddm.UseDocumentFeederToolStripMenuItem2.PerformClick(),
                             Sub(d)
                                 If d.Text <> "Scan Input" Then d.Close() : Return
                                 Find(Of RadioButton)(d, ".PDF").Checked = True
                                 Find(Of Button)(d, "Scan").PerformClick()
                             End Sub)
        Assert.True(PdfSharp.Pdf.IO.PdfReader.Open(lease, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount > pages)
    End Sub

    ' The drag events as the drag machinery raises them on the tree: enter (which sets the effect)
    ' and, when an effect was given, drop.
    Private Function DropOnTree(data As DataObject, target As TreeNode) As DragDropEffects
        Dim at = ddm.DdmTree1.PointToScreen(target.Bounds.Location + New Size(2, 2))
        Dim e As New DragEventArgs(data, 0, at.X, at.Y, DragDropEffects.All, DragDropEffects.None)
        Dim raise = Sub(name As String) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ddm.DdmTree1, {e})
        raise("OnDragEnter")
        If e.Effect <> DragDropEffects.None Then raise("OnDragDrop")
        Return e.Effect
    End Function

    ' With Drag On, files dragged from the list onto a tree folder move there, and a tree
    ' folder dragged onto another moves with its files; with Drag Off the tree takes nothing.
    ' (A tree selection shows again whichever drag button it finds visible, so the toggle comes
    ' after the selections.)
    <Fact>
    Public Sub DragAndDrop()
        ddm.Width = 1600 ' the whole toolbar: a button in its overflow is not Visible
        Dim forms = cab.Node(ddm, "OFFICE\Forms\Templates")
        Dim policies = cab.Node(ddm, "OFFICE\Policies")
        Dim target = cab.Node(ddm, "CLIENTS\B\Baker, Bob (4444)\Tax\2014")
        cab.Node(ddm, "CLIENTS\A\Adams, Ann (1234)\Tax\2014")
        Dim w2 = Path.Combine(Folder("CLIENTS\A\Adams, Ann (1234)\Tax\2014"), "W-2 Acme Corp.pdf")
        Dim letter = Path.Combine(Folder("OFFICE\Forms\Engagement Letters"), "Individual.txt")
        Assert.Equal(DragDropEffects.None, DropOnTree(New DataObject(DataFormats.FileDrop, {letter}), target))
        Assert.True(File.Exists(letter))

        ddm.TSB_Drag_Off.PerformClick() ' the button shows the state: "Drag Off" turns it on
        ddm.DdmListView1.moveFlag = True
        Assert.Equal(DragDropEffects.Move, DropOnTree(New DataObject(DataFormats.FileDrop, {w2}), target))
        ddm.DdmListView1.moveFlag = False
        Assert.False(File.Exists(w2))
        Assert.True(File.Exists(Path.Combine(Folder("CLIENTS\B\Baker, Bob (4444)\Tax\2014"), "W-2 Acme Corp.pdf")))

        DropOnTree(New DataObject(GetType(TreeNode).FullName, forms), policies)
        Assert.True(File.Exists(Path.Combine(Folder("OFFICE\Policies\Templates"), "Invoice template.txt")))
        Assert.False(Directory.Exists(Folder("OFFICE\Forms\Templates")))
    End Sub

    ' With the mouse: with dragging off (as the cabinet starts) nothing is dropped; with it
    ' on the drag goes on while the button is down, so a file dragged from the list moves once,
    ' onto the folder it is dropped on.
    <Fact>
    Public Sub AFileDraggedWithTheMouseMovesWhereItIsDropped()
        ddm.Width = 1600
        Dim target = cab.Node(ddm, "CLIENTS\B\Baker, Bob (4444)")
        cab.Node(ddm, "CLIENTS\A\Adams, Ann (1234)\Tax\2014")
        Dim item = ddm.DdmListView1.FindItemWithText("1099-B Brokerage")
        Dim from = ddm.DdmListView1.PointToScreen(item.Bounds.Location + New Size(5, 5)), onto = ddm.DdmTree1.PointToScreen(target.Bounds.Location + New Size(5, 5))
        MouseDrag(from, onto)
        Assert.False(File.Exists(Path.Combine(Folder("CLIENTS\B\Baker, Bob (4444)"), "1099-B Brokerage.pdf")))
        Assert.True(File.Exists(Path.Combine(Folder("CLIENTS\A\Adams, Ann (1234)\Tax\2014"), "1099-B Brokerage.pdf")))
        ddm.TSB_Drag_Off.PerformClick()
        MouseDrag(from, onto)
        Assert.True(File.Exists(Path.Combine(Folder("CLIENTS\B\Baker, Bob (4444)"), "1099-B Brokerage.pdf")))
        Assert.False(File.Exists(Path.Combine(Folder("CLIENTS\A\Adams, Ann (1234)\Tax\2014"), "1099-B Brokerage.pdf")))
    End Sub

    ' Without SMTP (Setup > Email) the selected documents go to the mail program
    ' (Simple MAPI) as attachments, and each one's .dat logs it.
    <Fact>
    Public Sub EmailThroughTheMailProgram()
        Dim outbox = Path.Combine(cab.Root, "outbox")
        Environment.SetEnvironmentVariable("SIMPLEMAPI_OUTBOX", outbox)
        Dim smtp = DocumentManager.My.Settings.emailusesmtp, server = DocumentManager.My.Settings.emailserver
        Try
            Dialogs.WhileShowing(Sub() ddm.EmailToolStripMenuItem1.PerformClick(),
                                 Sub(d)
                                     Dim f = DirectCast(d, EmailSetup)
                                     f.UseSmtpCHK.Checked = False
                                     f.ServerTXT.Text = "smtp.example.com"
                                     f.OKBTN.PerformClick()
                                 End Sub)
            Assert.Equal("smtp.example.com", DocumentManager.My.Settings.emailserver)
            cab.Node(ddm, Policies)
            ddm.DdmListView1.Items(0).Selected = True
            ddm.TSB_Email.PerformClick()
            Dim mail = File.ReadAllText(Directory.GetFiles(outbox, "*.eml").Single())
            Assert.Contains("filename=""Office policy.txt""", mail)
            Assert.Contains("Document E-mailed", File.ReadAllText(Path.Combine(Folder(Policies), "Office policy.dat")))
        Finally
            DocumentManager.My.Settings.emailusesmtp = smtp
            DocumentManager.My.Settings.emailserver = server
            DocumentManager.My.Settings.Save()
            Environment.SetEnvironmentVariable("SIMPLEMAPI_OUTBOX", Nothing)
        End Try
    End Sub
End Class
