Imports System.IO
Imports System.Reflection
Imports DocumentManager
Imports Microsoft.Win32

''' <summary>Drag and drop, Archive, DorteMex, help, the window's settings, the error log and Options through DDM as the program joins it.</summary>
Public Class MoreJobsTests
    ''' <summary>The drag events as the drag machinery raises them on a control: enter (which sets the effect) and, when one was given, drop.</summary>
    Private Shared Function Drop(target As Control, data As DataObject, at As Point, Optional keyState As Integer = 0) As DragDropEffects
        Dim p = target.PointToScreen(at)
        Dim e As New DragEventArgs(data, keyState, p.X, p.Y, DragDropEffects.All, DragDropEffects.None)
        Dim raise = Sub(name As String) GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
        raise("OnDragEnter")
        If e.Effect <> DragDropEffects.None Then raise("OnDragDrop")
        Return e.Effect
    End Function

    Private Shared Function Files(ParamArray names As String()) As DataObject
        Return New DataObject(DataFormats.FileDrop, names)
    End Function

    ' With Drag Off nothing drops; with Drag On files dragged from the list onto a client
    ' move there, a right-drop onto a client asks and copies, a folder dragged onto a client moves
    ' with its files, and files dropped on the list go to the selected folder (a right-drop by the
    ' Move item of its menu).
    <Fact>
    Public Sub DragAndDrop()
        Dim tax As New Tax()
        Dim adams = tax.Docs(Tax.Adams), baker = tax.Docs(Tax.Baker)
        Dim notes = Path.Combine(adams, "Notes.txt"), memo = Path.Combine(tax.Root, "Memo.txt")
        File.WriteAllText(notes, "n")
        File.WriteAllText(memo, "m")
        Using f = tax.Open()
            f.Width = 1600 ' the whole toolbar: a button in its overflow is not Visible
            Dim at = Function(n As TreeNode) n.Bounds.Location + New Size(2, 2)
            Assert.Equal(DragDropEffects.None, Drop(f.DdmTree1, Files(notes), at(f.DdmTree1.Nodes(2))))
            f.TSB_Drag_Off.PerformClick() ' the button shows the state: "Drag Off" turns it on

            f.DdmListView1.moveFlag = True
            Assert.Equal(DragDropEffects.Move, Drop(f.DdmTree1, Files(notes), at(f.DdmTree1.Nodes(2))))
            f.DdmListView1.moveFlag = False
            Assert.False(File.Exists(notes))
            Assert.True(File.Exists(Path.Combine(baker, "Notes.txt")))

            Drop(f.DdmTree1, Files(memo), at(f.DdmTree1.Nodes(2)), 2)
            f.DdmTree1.CopyDragMenuItem.PerformClick()
            Assert.True(File.Exists(Path.Combine(baker, "Memo.txt")))
            Assert.True(File.Exists(memo))

            Dim correspondence = f.DdmTree1.Nodes(1).Nodes(0)

            Drop(f.DdmTree1, New DataObject(GetType(TreeNode).FullName, correspondence), at(f.DdmTree1.Nodes(2)))
            Assert.True(File.Exists(Path.Combine(baker, "Correspondence", "Letter.txt")))
            Assert.False(Directory.Exists(Path.Combine(adams, "Correspondence")))

            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(3)
            Drop(f.DdmListView1, Files(memo), New Point(20, 40), 2)
            f.DdmListView1.MoveDragItem.PerformClick()
            Assert.True(File.Exists(Path.Combine(CStr(f.DdmTree1.Nodes(3).Tag), "Memo.txt")))
            Assert.False(File.Exists(memo))
            File.WriteAllText(memo, "m2")
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(0)
            Assert.Equal(DragDropEffects.All, Drop(f.DdmListView1, Files(memo), New Point(20, 40)))
            Assert.Equal("m2", File.ReadAllText(Path.Combine(CStr(f.DdmTree1.Nodes(0).Tag), "Memo.txt")))
            Assert.True(File.Exists(memo))
        End Using
    End Sub

    ' With the mouse: with dragging off (as the cabinet starts) nothing is dropped; with it on
    ' the drag goes on while the button is down, so a file dragged from the list moves once, onto
    ' the last client it is dropped on, whose highlight goes.
    <Fact>
    Public Sub AFileDraggedWithTheMouseMovesWhereItIsDropped()
        Dim tax As New Tax()
        File.WriteAllText(Path.Combine(tax.Docs(Tax.Adams), "Notes.txt"), "n")
        Using f = tax.Open()
            f.Width = 1600
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Dim item = f.DdmListView1.FindItemWithText("Notes"), chen = f.DdmTree1.Nodes(3)
            Dim from = f.DdmListView1.PointToScreen(item.Bounds.Location + New Size(5, 5)), onto = f.DdmTree1.PointToScreen(chen.Bounds.Location + New Size(5, 5))
            MouseDrag(from, onto)
            Assert.False(File.Exists(Path.Combine(CStr(chen.Tag), "Notes.txt")))
            Assert.True(File.Exists(Path.Combine(tax.Docs(Tax.Adams), "Notes.txt")))
            f.TSB_Drag_Off.PerformClick()
            MouseDrag(from, onto)
            Assert.True(File.Exists(Path.Combine(CStr(chen.Tag), "Notes.txt")))
            Assert.False(File.Exists(Path.Combine(tax.Docs(Tax.Adams), "Notes.txt")))
            Assert.Equal(f.DdmTree1.BackColor, chen.BackColor)
        End Using
    End Sub

    ' Archive opens the archive dialog on the tree's clients (not General), and the ticked
    ' client's folders are copied to the folder the EDMMGR stand-in names for its ID.
    <Fact>
    Public Sub ArchiveClients()
        Dim tax As New Tax()
        Dim archive = Path.Combine(tax.Root, "archive")
        Dim map = Path.Combine(Tax.Out, "EDMMGR.MAP")
        Dim found = If(File.Exists(map), File.ReadAllText(map), Nothing)
        File.WriteAllText(map, Tax.Adams & "=" & archive & vbLf)
        Try
            Using f = tax.Open()
                f.ARCHIVERBTN.PerformClick()
                Dim dlg = Application.OpenForms.OfType(Of FENMEDEX.FENMEDEX)().Single()
                Dim named = Function(name As String) All(dlg).Single(Function(c) c.Name = name)
                Try
                    Dim clients = DirectCast(named("ClientTVW"), TreeView)
                    Assert.Equal({"ADAMS, ANN (6789)", "BAKER, BOB (4444)", "CHEN, CAROL (7777)"}, Tax.Texts(clients.Nodes))
                    clients.Nodes(0).Checked = True
                    DirectCast(named("OKBTN"), Button).PerformClick()
                    Pump(Function() named("CLOSEBTN").Text = "&Close", 30)
                    Assert.Equal("Archiving: 1 of: 1" & vbNewLine & "Process Complete", named("ProgressLBL").Text)
                Finally
                    dlg.Dispose()
                End Try
            End Using
        Finally
            If found Is Nothing Then File.Delete(map) Else File.WriteAllText(map, found)
        End Try
        Assert.True(File.Exists(Path.Combine(archive, "W2.pdf")))
        Assert.True(File.Exists(Path.Combine(archive, "Correspondence", "Letter.txt")))
    End Sub

    ''' <summary>The arguments of the DorteMex.exe started with dbf (found among the processes, then ended).</summary>
    Private Shared Function DorteMexArgs(dbf As String) As String()
        Dim args As String() = Nothing
        Pump(Function()
                     For Each procDir In Directory.GetDirectories("/proc").Where(Function(d) Path.GetFileName(d).All(AddressOf Char.IsDigit))
                         Try
                             Dim cmd = File.ReadAllText(Path.Combine(procDir, "cmdline")).TrimEnd(ChrW(0)).Split(ChrW(0))
                             If cmd.Any(Function(c) c.EndsWith("DorteMex.exe")) AndAlso cmd.Contains(dbf) Then
                                 Process.GetProcessById(CInt(Path.GetFileName(procDir))).Kill()
                                 args = cmd.SkipWhile(Function(c) Not c.EndsWith("DorteMex.exe")).Skip(1).ToArray()
                             End If
                         Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ArgumentException
                         End Try
                     Next
                     Return args IsNot Nothing
                 End Function, 20)
        Return args
    End Function

    ' A start with argument 5 "GW" for one client starts DorteMex.exe (through mono)
    ' with the paths, the preparer, the client and "GW", and so does the DorteMex button, also for
    ' a dbf path ending in "\"; the DorteMex menu's status, batch and single-job items stay hidden.
    <Fact>
    Public Sub GWStartsDorteMexForTheClient()
        Dim tax As New Tax()
        Dim f = DocumentManager.My.MyProject.Forms.DDM
        DDM.exeDir = Tax.Out ' the program's folder, where DorteMex.exe is
        Using g = tax.Open({Tax.Baker, tax.Data, tax.Dbf, "Pat Preparer", "BAKER, BOB", "GW"})
            Assert.Equal({"", tax.Data & Path.DirectorySeparatorChar, tax.Dbf, "Pat Preparer", "BAKER, BOB (4444)", "GW"}, DorteMexArgs(tax.Dbf))
            Assert.DoesNotContain(f.TSB_DorteMex.DropDownItems.Cast(Of ToolStripItem)(), Function(i) i.Available)
            DDM.dbfPath = tax.Dbf & "\"
            f.TSB_DorteMex.PerformClick()
            Assert.Equal(tax.Dbf & "\", DorteMexArgs(tax.Dbf & "\")(2))
        End Using
    End Sub

    ' Help > Video Tutorials opens the video in the browser.
    <Fact>
    Public Sub VideoLinkOpensInTheBrowser()
        Dim tax As New Tax()
        Using f = tax.Open()
            f.PrintingReturnsToDDMToolStripMenuItem.PerformClick()
            Assert.Equal({"https://vimeo.com/80366139"}, tax.Opened())
        End Using
    End Sub

    ' On closing, the window's size, its state (in DMSSetup.INI beside the program) and the
    ' selected folder are kept; the next start without a client takes the size and that folder.
    <Fact>
    Public Sub SizeStateAndLastFolderKept()
        Const key As String = "HKEY_CURRENT_USER\SOFTWARE\Fabrikam Labs\DDM"
        Dim kept = {"Width", "Height", "SearchFolder"}.ToDictionary(Function(n) n, Function(n) Registry.GetValue(key, n, Nothing))
        Dim tax As New Tax()
        Try
            Dim f = tax.Open()
            DDM.exeDir = tax.Root
            f.Size = New Size(910, 640)
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1).Nodes(0)
            f.Close()
            Assert.Equal("ADAMS, ANN (6789)\Correspondence", Registry.GetValue(key, "SearchFolder", Nothing))
            Assert.Contains("Maximized=0", File.ReadAllText(Path.Combine(tax.Root, "DMSSetup.INI")))
            Using g = tax.Open()
                Assert.Equal(New Size(910, 640), g.Size)
                Assert.Equal("ADAMS, ANN (6789)\Correspondence", g.DdmTree1.SelectedNode.FullPath)
            End Using
        Finally
            Using k = Registry.CurrentUser.CreateSubKey("SOFTWARE\Fabrikam Labs\DDM")
                For Each v In kept
                    If v.Value Is Nothing Then k.DeleteValue(v.Key, False) Else k.SetValue(v.Key, v.Value)
                Next
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' The program started as the tax program starts it (mono drkdms.exe, from BELRITEC14), from a
    ''' program folder of its own, with a home and a temporary folder of its own (so no running copy
    ''' of the tests' takes its arguments).
    ''' </summary>
    Private Shared Function Start(tax As Tax, prog As String, ParamArray args As String()) As Process
        Directory.CreateDirectory(prog)
        For Each name In {"drkdms.exe", "drkdms.exe.config"}
            File.Copy(Path.Combine(Tax.Out, name), Path.Combine(prog, name), True)
        Next
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(prog, "drkdms.exe") & """" & String.Concat(args.Select(Function(a) " """ & a & """"))) With {
            .UseShellExecute = False, .WorkingDirectory = Path.Combine(tax.Root, "BELRITEC14"), .RedirectStandardError = True}
        If Environment.GetEnvironmentVariable("XAUTHORITY") Is Nothing Then psi.EnvironmentVariables("XAUTHORITY") = Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".Xauthority")
        psi.EnvironmentVariables("HOME") = Directory.CreateDirectory(Path.Combine(tax.Root, "home")).FullName
        psi.EnvironmentVariables("TMPDIR") = Directory.CreateDirectory(Path.Combine(tax.Root, "tmp")).FullName
        psi.EnvironmentVariables("MONO_PATH") = Tax.Out
        psi.EnvironmentVariables("LD_LIBRARY_PATH") = Tax.Out
        Dim p = Process.Start(psi)
        p.BeginErrorReadLine()
        Return p
    End Function

    ' An error nothing catches is appended to drkdms.log beside the program (here a
    ' Config.14 cut short, read at a start without arguments).
    <Fact>
    Public Sub CrashLogBesideTheProgram()
        Dim tax As New Tax()
        Dim config = Path.Combine(tax.Root, "cf", "Config.14")
        File.WriteAllText(config, File.ReadAllText(config).Substring(0, 300))
        Dim prog = Path.Combine(tax.Root, "prog")
        Using p = Start(tax, prog)
            Assert.True(p.WaitForExit(60000))
        End Using
        Assert.Contains("startIndex", File.ReadAllText(Path.Combine(prog, "drkdms.log")))
    End Sub

    ' Setup > Options (menu clicks; Save): the account number goes to PtchMgr12.INI and the
    ' scanner interface to DMSSetup.INI beside the program, and the status list is written there.
    <Fact>
    Public Sub OptionsSaveBesideTheProgram()
        Dim tax As New Tax()
        Dim prog = Path.Combine(tax.Root, "prog")
        Directory.CreateDirectory(prog)
        File.WriteAllText(Path.Combine(prog, "PtchMgr12.INI"), "[PatchManager]" & vbCrLf & "ACCT=100200" & vbCrLf)
        File.WriteAllText(Path.Combine(prog, "DMSSetup.INI"), "[Belritec Document Manager]" & vbCrLf & "Data Path=" & Path.Combine(tax.Root, "BELRITEC14", "DDM") & "/" & vbCrLf)
        File.Copy(Path.Combine(Tax.Out, "DocumentStatus.txt"), Path.Combine(prog, "DocumentStatus.txt"))
        Pump(Function() False, 1) ' windows the in-process tests closed go first (and release the pointer)
        Using p = Start(tax, prog, "", tax.Data, tax.Dbf, "Pat Preparer")
            Try
                Dim search = Function(name As String) XDo("search --onlyvisible --pid " & p.Id & " --name """ & name & """").Trim().Split(ControlChars.Lf).First()
                Dim w = ""
                For i = 1 To 60
                    w = search("Working Cabinet")
                    If w <> "" Then Exit For
                    Threading.Thread.Sleep(500)
                Next
                Threading.Thread.Sleep(1500)
                Dim options = ""
                For i = 1 To 6
                    ' A busy machine may draw the menu late: the clicks are tried again.
                    XDo("windowraise " & w)
                    XDo("mousemove --window " & w & " 83 14 click 1")
                    Threading.Thread.Sleep(1000 * i)
                    XDo("mousemove --window " & w & " 100 38 click 1")
                    Threading.Thread.Sleep(1500)
                    options = search("Document Manager Options")
                    If options <> "" Then Exit For
                    XDo("key Escape")
                Next
                Assert.NotEqual("", options)
                Threading.Thread.Sleep(1000)
                XDo("key --window " & options & " Return") ' Save is the dialog's AcceptButton
                Pump(Function() File.Exists(Path.Combine(prog, "common.txt")), 10)
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        Assert.Contains("ACCT=100200", File.ReadAllText(Path.Combine(prog, "PtchMgr12.INI")))
        Assert.Contains("Scan Interface=", File.ReadAllText(Path.Combine(prog, "DMSSetup.INI")))
        Assert.Equal(File.ReadAllText(Path.Combine(Tax.Out, "DocumentStatus.txt")).Replace(vbCrLf, vbLf), File.ReadAllText(Path.Combine(prog, "DocumentStatus.txt")).Replace(vbCrLf, vbLf))
    End Sub

    Private Shared Function XDo(args As String) As String
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function
End Class
