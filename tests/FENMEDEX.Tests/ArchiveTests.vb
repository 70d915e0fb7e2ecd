Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the archive dialog over client folders in a temp root, with the client-to-archive map
''' beside the test binaries rewritten per test.
''' </summary>
Public Class ArchiveTests
    Implements IDisposable
    Private ReadOnly root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private Shared ReadOnly Map As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EDMMGR.MAP")
    ''' <summary>
    ''' The map's content before the test, or Nothing when there was none, so Dispose can restore it
    ''' or delete it.
    ''' </summary>
    Private ReadOnly mapFound As String = If(File.Exists(Map), File.ReadAllText(Map), Nothing)

    ' The program's map is put back as it was found.
    Public Sub Dispose() Implements IDisposable.Dispose
        If mapFound Is Nothing Then File.Delete(Map) Else File.WriteAllText(Map, mapFound)
    End Sub

    ' A client's root node as the Working Cabinet's DDMTree builds it: the text shows the name,
    ' Name holds the encrypted ID and Tag the client's documents folder; subfolders are children.
    Private Function ClientNode(id As Integer, name As String) As TreeNode
        ' Worked: 123456789 plus 235 is hex 75BCE00, padded to 075BCE00 and reversed to 00ECB570;
        ' id 5 gives F0, 000000F0, then 0F000000.
        Dim hexId = Hex(id + 235).PadLeft(8, "0"c).ToCharArray()
        Array.Reverse(hexId)
        ' Each client gets its own documents folder under root\ddm\<id>, the folder the dialog
        ' archives.
        Dim folder = Directory.CreateDirectory(Path.Combine(root, "ddm", id.ToString(), "documents")).FullName
        Dim node As New TreeNode(name) With {.Name = New String(hexId), .Tag = folder}
        Return node
    End Function

    Private Shared Function AddFolder(parent As TreeNode, name As String) As TreeNode
        ' The child's Tag is a real folder inside its parent's, so the tree and the disk nest the
        ' same way.
        Dim child As New TreeNode(name) With {.Tag = Directory.CreateDirectory(Path.Combine(CStr(parent.Tag), name)).FullName}
        parent.Nodes.Add(child)
        Return child
    End Function

    ' The EDMMGR stand-in reads the client-to-archive map beside the program.
    Private Function MapArchive(ParamArray ids() As Integer) As String
        Dim archive = Path.Combine(root, "archive")
        ' One line per id: nine-digit id, =, then archive\id (7 gives 000000007=...\archive\7);
        ' the whole map is replaced, so ids left out have no archive.
        File.WriteAllLines(Map,
                           ids.Select(Function(i) i.ToString("000000000") & "=" & Path.Combine(archive, i.ToString())))
        Return archive
    End Function

    Private Shared Sub RunArchive(dlg As Global.FENMEDEX.FENMEDEX, Optional cancel As Boolean = False)
        ' Cancel is pressed straight after OK, before any event is pumped, while the first client
        ' is being archived.
        dlg.OKBTN.PerformClick()
        If cancel Then dlg.CLOSEBTN.PerformClick()
        Dim until = Date.Now.AddSeconds(30)
        ' &Close marks the end of the run; events are pumped so the dialog can progress, with a 30
        ' s limit before the assertion fails.
        While dlg.CLOSEBTN.Text <> "&Close" AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.Equal("&Close", dlg.CLOSEBTN.Text)
    End Sub

    ' A ticked client with no map line (Baker) is not copied anywhere, an unticked one (Cole) not
    ' archived.
    <Fact>
    Public Sub ArchivesTheTickedClientsFolderTree()
        Dim ann = ClientNode(123456789, "Adams (56789)")
        File.WriteAllText(Path.Combine(CStr(ann.Tag), "letter.txt"), "top")
        Dim year = AddFolder(ann, "2023")
        File.WriteAllText(Path.Combine(CStr(year.Tag), "return.pdf"), "pdf")
        File.WriteAllText(Path.Combine(CStr(AddFolder(year, "W2").Tag), "w2.txt"), "w2")
        Dim bob = ClientNode(5, "Baker (00005)")
        File.WriteAllText(Path.Combine(CStr(bob.Tag), "bob.txt"), "bob")
        Dim archive = MapArchive(123456789, 7)
        Dim tree As New TreeView
        ' GENERAL sits between the clients but is not offered, so ClientTVW holds Adams, Baker and
        ' Cole at indexes 0 to 2.
        tree.Nodes.AddRange({ann, New TreeNode("GENERAL") With {.Tag = root}, bob, ClientNode(7, "Cole (00007)")})

        Using dlg As New Global.FENMEDEX.FENMEDEX(tree.Nodes)
            dlg.Show()
            dlg.ClientTVW.Nodes(0).Checked = True
            ' Index 1 is Baker, who has no map line; Cole stays unticked.
            dlg.ClientTVW.Nodes(1).Checked = True
            RunArchive(dlg)
            ' Both ticked clients are counted, Baker included though nothing of his is copied.
            Assert.Equal("Archiving: 2 of: 2" & vbNewLine & "Process Complete", dlg.ProgressLBL.Text)
            Assert.False(dlg.ClientTVW.Nodes(0).Checked)
        End Using
        ' The whole tree is copied under archive\<id>, keeping 2023 and 2023\W2 nested.
        Dim annArchive = Path.Combine(archive, "123456789")
        Assert.Equal("top", File.ReadAllText(Path.Combine(annArchive, "letter.txt")))
        Assert.Equal("pdf", File.ReadAllText(Path.Combine(annArchive, "2023", "return.pdf")))
        Assert.Equal("w2", File.ReadAllText(Path.Combine(annArchive, "2023", "W2", "w2.txt")))
        ' No relative No Path folder may appear for Baker's missing map line.
        Assert.False(Directory.Exists("No Path"))
        Assert.False(Directory.Exists(Path.Combine(archive, "7")))
    End Sub

    ' A rerun skips a file whose name and date match the archived one, and keeps a changed file
    ' beside it as name(n).ext.
    <Fact>
    Public Sub RerunSkipsArchivedFilesAndNumbersChangedOnes()
        Dim ann = ClientNode(42, "Adams (00042)")
        Dim letter = Path.Combine(CStr(ann.Tag), "letter.txt")
        File.WriteAllText(letter, "first")
        File.WriteAllText(Path.Combine(CStr(ann.Tag), "same.txt"), "same")
        Dim archived = Path.Combine(MapArchive(42), "42")
        Dim tree As New TreeView
        tree.Nodes.Add(ann)
        ' The lone client comes ticked, so each run archives it without a click; run 2 changes
        ' letter.txt and run 3 repeats with nothing changed.
        For run = 1 To 3
            If run = 2 Then
                File.WriteAllText(letter, "second")
                ' Moving the date five minutes ahead makes it differ from the archived copy even
                ' if the write falls within the file system's time resolution.
                File.SetLastWriteTime(letter, Date.Now.AddMinutes(5))
            End If
            Using dlg As New Global.FENMEDEX.FENMEDEX(tree.Nodes)
                dlg.Show()
                RunArchive(dlg)
            End Using
        Next
        Assert.Equal("first", File.ReadAllText(Path.Combine(archived, "letter.txt")))
        ' The changed letter is kept beside the first copy rather than over it.
        Assert.Equal("second", File.ReadAllText(Path.Combine(archived, "letter(1).txt")))
        ' Exactly three files: same.txt was skipped each time and run 3 added no further numbered
        ' copy; ordinal order puts ( before ., so letter(1).txt sorts first.
        Assert.Equal({"letter(1).txt", "letter.txt", "same.txt"}, Directory.GetFiles(archived).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub ListsClientRootsAndNeedsOneTicked()
        Dim tree As New TreeView
        ' General in this spelling is left out too, leaving Cole alone.
        tree.Nodes.AddRange({New TreeNode("General"), ClientNode(7, "Cole (00007)")})
        Using dlg As New Global.FENMEDEX.FENMEDEX(tree.Nodes)
            dlg.Show()
            ' GENERAL is never offered, and a lone client comes ticked.
            Assert.Equal({"Cole (00007)"}, dlg.ClientTVW.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.True(dlg.ClientTVW.Nodes(0).Checked)
            dlg.UnselAllBTN.PerformClick()
            Assert.False(dlg.ClientTVW.Nodes(0).Checked)
            ' With nothing ticked, OK only shows the message; the button still reads &Close, so no
            ' run started.
            Assert.Equal({"No Client Selected"}, Dialogs.WhileShowing(Sub() dlg.OKBTN.PerformClick(), Sub(d) d.Close()))
            Assert.Equal("&Close", dlg.CLOSEBTN.Text)
            dlg.SelAllBTN.PerformClick()
            Assert.True(dlg.ClientTVW.Nodes(0).Checked)
        End Using
    End Sub

    ' Cancel takes effect between clients: the client being archived finishes, the rest wait.
    <Fact>
    Public Sub CancelStopsAfterTheCurrentClient()
        Dim first = ClientNode(11, "First (00011)")
        File.WriteAllText(Path.Combine(CStr(first.Tag), "a.txt"), "a")
        Dim second = ClientNode(12, "Second (00012)")
        File.WriteAllText(Path.Combine(CStr(second.Tag), "b.txt"), "b")
        Dim archive = MapArchive(11, 12)
        Dim tree As New TreeView
        tree.Nodes.AddRange({first, second})
        Using dlg As New Global.FENMEDEX.FENMEDEX(tree.Nodes)
            dlg.Show()
            ' Both clients ticked; RunArchive then presses Cancel right after OK.
            dlg.SelAllBTN.PerformClick()
            RunArchive(dlg, cancel:=True)
            Assert.Equal("Archiving: 1 of: 2" & vbNewLine & "Process Canceled", dlg.ProgressLBL.Text)
            ' The second client keeps its tick because it was never archived.
            Assert.True(dlg.ClientTVW.Nodes(1).Checked)
        End Using
        Assert.True(File.Exists(Path.Combine(archive, "11", "a.txt")))
        Assert.False(Directory.Exists(Path.Combine(archive, "12")))
    End Sub

    ' A copy that fails (a file holds the client's archive folder name) is reported as failed.
    <Fact>
    Public Sub FailedCopyIsReported()
        Dim client = ClientNode(13, "Dunn (00013)")
        File.WriteAllText(Path.Combine(CStr(client.Tag), "c.txt"), "c")
        ' MapArchive's folder is created here and a file named 13 put where Dunn's archive folder
        ' belongs, so creating that folder fails.
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(MapArchive(13)).FullName, "13"), "a file")
        Dim tree As New TreeView
        tree.Nodes.Add(client)
        Using dlg As New Global.FENMEDEX.FENMEDEX(tree.Nodes)
            dlg.Show()
            RunArchive(dlg)
            ' Only the start is checked; the failure text follows it.
            Assert.StartsWith("Archiving: 1 of: 1" & vbNewLine & "Process Failed: ", dlg.ProgressLBL.Text)
        End Using
    End Sub
End Class
