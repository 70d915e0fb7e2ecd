Imports System.IO
Imports System.Reflection
Imports DocumentManager

Public Class TreeTests
    Implements IDisposable

    Private ReadOnly cab As New Cabinet()
    Private ReadOnly ddm As DDM = cab.Open()

    Public Sub Dispose() Implements IDisposable.Dispose
        ddm.Dispose()
    End Sub

    ' The cabinets at the top, a client folder's files in the list with their type, date,
    ' description (from the .dat beside each) and the Signed / Encrypted marks.
    <Fact>
    Public Sub BrowseShowsCabinetsAndAFoldersFiles()
        Assert.Equal({"CLIENTS", "OFFICE", "PERSONNEL"}, ddm.DdmTree1.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        cab.Node(ddm, "CLIENTS\A\Adams, Ann (1234)\Tax\2014")
        Dim rows = ddm.DdmListView1.Items.Cast(Of ListViewItem)().ToDictionary(Function(i) i.Text, Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray())
        Assert.Equal({"1099-B Brokerage", "Form 8879 signed", "W-2 Acme Corp"}, rows.Keys.OrderBy(Function(k) k))
        Assert.Equal(".pdf File", rows("W-2 Acme Corp")(1))
        Assert.Equal("W-2 from Acme Corp", rows("W-2 Acme Corp")(3))
        Assert.Equal("Signed .pdf File", rows("Form 8879 signed")(1))
        Assert.Equal(File.GetLastWriteTime(rows("W-2 Acme Corp")(5)).ToString(), rows("W-2 Acme Corp")(2))
        ' A name shorter than a link file's "DLF" ending is listed too, and so is an empty link file.
        File.WriteAllText(Path.Combine(cab.Data, "CLIENTS", "B", "Baker, Bob (4444)", "Tax", "2014", "W2"), "")
        File.WriteAllText(Path.Combine(cab.Data, "CLIENTS", "B", "Baker, Bob (4444)", "Tax", "2014", "Empty.DLF"), "")
        cab.Node(ddm, "CLIENTS\B\Baker, Bob (4444)\Tax\2014")
        Assert.Contains(ddm.DdmListView1.Items.Cast(Of ListViewItem)(), Function(i) i.Text = "Return copy" AndAlso i.SubItems(1).Text = "Encrypted .pdf File")
        Assert.Contains(ddm.DdmListView1.Items.Cast(Of ListViewItem)(), Function(i) i.Text = "W2")
        Assert.Contains(ddm.DdmListView1.Items.Cast(Of ListViewItem)(), Function(i) i.Text = "Empty" AndAlso i.SubItems(1).Text = "Linked -  File")
    End Sub

    ' A cabinet (toolbar), a drawer (Setup menu) and a folder (tree menu) each make their
    ' folder on disk and are selected; a name already there is refused.
    <Fact>
    Public Sub NewCabinetDrawerAndFolder()
        Dialogs.WhileShowing(Sub() ddm.TSB_New_Cabinet.PerformClick(), Typing("ARCHIVE"))
        Assert.True(Directory.Exists(Path.Combine(cab.Data, "ARCHIVE")))
        Assert.Equal("ARCHIVE", ddm.DdmTree1.SelectedNode.FullPath)
        Dialogs.WhileShowing(Sub() ddm.NewDrawerF3ToolStripMenuItem.PerformClick(), Typing("2013"))
        Assert.Equal("ARCHIVE\2013", ddm.DdmTree1.SelectedNode.FullPath)
        Dialogs.WhileShowing(Sub() ddm.NewFolderForToolStripMenuItem.PerformClick(), Typing("Returns"))
        Assert.True(Directory.Exists(Path.Combine(cab.Data, "ARCHIVE", "2013", "Returns")))
        Assert.Equal("ARCHIVE\2013\Returns", ddm.DdmTree1.SelectedNode.FullPath)

        cab.Node(ddm, "OFFICE")
        Dim shown = Dialogs.WhileShowing(Sub() ddm.TSB_New_Drawer.PerformClick(), Typing("forms"))
        Assert.Contains("Belritec Document Manager", shown)
        Assert.Equal("OFFICE\Forms", ddm.DdmTree1.SelectedNode.FullPath)
    End Sub

    ' Rename a folder on disk and in the tree; a name that a sibling has is refused; delete
    ' only an empty folder.
    <Fact>
    Public Sub RenameAndDeleteAFolder()
        cab.Node(ddm, "OFFICE\Forms\Templates")
        Dialogs.WhileShowing(Sub() ddm.RenameToolStripMenuItem1.PerformClick(), Typing("Blank Forms"))
        Assert.True(Directory.Exists(Path.Combine(cab.Data, "OFFICE", "Forms", "Blank Forms")))
        Assert.False(Directory.Exists(Path.Combine(cab.Data, "OFFICE", "Forms", "Templates")))
        Assert.Equal("OFFICE\Forms\Blank Forms", ddm.DdmTree1.SelectedNode.FullPath)

        Dim shown = Dialogs.WhileShowing(Sub() ddm.RenameToolStripMenuItem1.PerformClick(), Typing("Engagement Letters"))
        Assert.Contains("Rename Error", shown)

        shown = Dialogs.WhileShowing(Sub() ddm.DeleteToolStripMenuItem1.PerformClick(), Sub(d) d.Close())
        Assert.Equal({"Delete Is Not Allowed"}, shown)
        Assert.True(Directory.Exists(Path.Combine(cab.Data, "OFFICE", "Forms", "Blank Forms")))

        File.Delete(Path.Combine(cab.Data, "OFFICE", "Forms", "Blank Forms", "Invoice template.txt"))
        ddm.DeleteToolStripMenuItem1.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(cab.Data, "OFFICE", "Forms", "Blank Forms")))
        Assert.Equal({"Engagement Letters"}, ddm.DdmTree1.Nodes(1).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
    End Sub

    ' Find selects the first folder whose name holds the text, each further Find the next,
    ' and after the last one says it has finished. (The walk takes folders in the order the disk
    ' gives them.)
    <Fact>
    Public Sub FindStepsThroughTheMatches()
        Dim both = {"CLIENTS\A\Adams, Ann (1234)\Tax", "CLIENTS\B\Baker, Bob (4444)\Tax"}
        ddm.TextBox1.Text = "tax"
        ddm.Button1.PerformClick()
        Pump(Function() ddm.DdmTree1.SelectedNode.Text = "Tax")
        Dim first = ddm.DdmTree1.SelectedNode.FullPath
        Assert.Contains(first, both)
        Pump(Function() Not ddm.DdmTree1.BackgroundWorker1.IsBusy)
        Pump(Function() False, 1) ' Mono's worker can stop being busy before its last progress report is delivered
        ddm.Button1.PerformClick()
        Assert.Equal(both.Single(Function(p) p <> first), ddm.DdmTree1.SelectedNode.FullPath)
        Pump(Function() Not ddm.DdmTree1.BackgroundWorker1.IsBusy)
        Dim shown = Dialogs.WhileShowing(Sub() ddm.Button1.PerformClick(), Sub(d) d.BeginInvoke(New Action(AddressOf d.Close)))   ' once the box is up (a box closed while it was still coming up stayed open)
        Assert.Equal({"Search"}, shown)
        Assert.Equal("", ddm.TextBox1.Text)
    End Sub

    ' F5 lists what has come into the folder since; Close All collapses the tree.
    <Fact>
    Public Sub RefreshAndCollapseAll()
        cab.Node(ddm, "OFFICE\Policies\2014")
        Assert.Equal(1, ddm.DdmListView1.Items.Count)
        File.WriteAllText(Path.Combine(cab.Data, "OFFICE", "Policies", "2014", "Holidays.txt"), "")
        GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ddm, {New KeyEventArgs(Keys.F5)})
        Assert.Equal({"Holidays", "Office policy"}, ddm.DdmListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t))

        cab.Node(ddm, "CLIENTS\A\Adams, Ann (1234)\Tax")
        ddm.CloseAllBTN.PerformClick()
        Assert.All(ddm.DdmTree1.Nodes.Cast(Of TreeNode)(), Sub(n) Assert.False(n.IsExpanded, n.Text))
        Assert.Equal("CLIENTS", ddm.DdmTree1.SelectedNode.FullPath)
    End Sub
End Class
