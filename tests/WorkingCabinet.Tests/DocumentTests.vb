Imports System.IO
Imports System.Reflection
Imports DocumentManager

Public Class DocumentTests
    Private Shared Function Names(f As DDM) As String()
        Return f.DdmListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Sub Pick(f As DDM, name As String)
        For Each i As ListViewItem In f.DdmListView1.Items
            i.Selected = (i.Text = name)
        Next
    End Sub

    ' The selected folder's files with description and status from the .dat side file
    ' (status: the DocumentStatus.txt line it numbers), sorted by the column clicked, then reversed.
    <Fact>
    Public Sub FileListWithDescriptionStatusSorted()
        Dim tax As New Tax()
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Dim w2 = f.DdmListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "W2")
            Assert.Equal({"W2", ".pdf File", "W-2 from Acme Corp", "In Progress"}, {w2.SubItems(0).Text, w2.SubItems(1).Text, w2.SubItems(3).Text, w2.SubItems(4).Text})
            Dim click = GetType(DDM).GetMethod("DdmListView1_ColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            click.Invoke(f, {f.DdmListView1, New ColumnClickEventArgs(0)})
            Assert.Equal({"1099-B", "W2"}, Names(f))
            click.Invoke(f, {f.DdmListView1, New ColumnClickEventArgs(0)})
            Assert.Equal({"W2", "1099-B"}, Names(f))
        End Using
    End Sub

    ' Opening a document logs "Document Opened." in its .dat.
    <Fact>
    Public Sub OpenLogsTheOpening()
        Dim tax As New Tax()
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Pick(f, "W2")
            f.OpenDocumentToolStripMenuItem.PerformClick()
            Assert.Equal({Path.Combine(tax.Docs(Tax.Adams), "W2.pdf")}, tax.Opened())
            Assert.Contains("Document Opened.", File.ReadAllText(Path.Combine(tax.Docs(Tax.Adams), "W2.dat")))
        End Using
    End Sub

    ' A new text file in the selected folder, named as typed with .TXT added; a Word and an
    ' Excel file through the Office stand-in.
    <Fact>
    Public Sub NewTextFile()
        Dim tax As New Tax()
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(2)
            Dialogs.WhileShowing(Sub() f.NewTextFileToolStripMenuItem.PerformClick(), Typing("Notes"))
            Assert.True(File.Exists(Path.Combine(tax.Docs(Tax.Baker), "Notes.TXT")))
            Assert.Contains("Notes", Names(f))
            Dialogs.WhileShowing(Sub() f.NewWordFileToolStripMenuItem.PerformClick(), Typing("Memo"))
            ' A second Memo at once is refused and the list selects the first.
            Assert.Equal(2, Dialogs.WhileShowing(Sub() f.NewWordFileToolStripMenuItem.PerformClick(), Typing("Memo")).Count)
            Assert.Equal({"Memo"}, f.DdmListView1.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            ' F5 lists a file put there from outside.
            File.WriteAllText(Path.Combine(tax.Docs(Tax.Baker), "Fax.txt"), "")
            Assert.DoesNotContain("Fax", Names(f))
            GetType(DDM).GetMethod("DDM_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, New KeyEventArgs(Keys.F5)})
            Assert.Contains("Fax", Names(f))
            Dialogs.WhileShowing(Sub() f.NewExcelFileToolStripMenuItem.PerformClick(), Typing("Budget"))
            Assert.Equal({"Budget", "Fax", "Memo", "Notes"}, Directory.GetFiles(tax.Docs(Tax.Baker)).Select(Function(p) Path.GetFileNameWithoutExtension(p)).Where(Function(n) Not {"W2", "1099-B"}.Contains(n)).OrderBy(Function(n) n).ToArray())
        End Using
    End Sub

    ' Import copies a file in (logged in its .dat); a link (.DLF) names the file, and
    ' opening the link opens that file.
    <Fact>
    Public Sub ImportAndLink()
        Dim tax As New Tax()
        Dim outside = Path.Combine(tax.Root, "Scan 17.pdf")
        File.Copy(Path.Combine(tax.Docs(Tax.Adams), "W2.pdf"), outside)
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(2)
            Dialogs.WhileShowing(Sub() f.TSB_Import.PerformClick(), Tax.Choosing(outside))
            Assert.True(File.Exists(Path.Combine(tax.Docs(Tax.Baker), "Scan 17.pdf")))
            Assert.Contains("Imported from " & outside, File.ReadAllText(Path.Combine(tax.Docs(Tax.Baker), "Scan 17.dat")))
            ' Imported again beside a new file: the name already there is refused, the new one comes in.
            Dim another = Path.Combine(tax.Root, "Scan 18.pdf")
            File.Copy(outside, another)
            Dialogs.WhileShowing(Sub() f.TSB_Import.PerformClick(), Tax.Choosing("""" & outside & """ """ & another & """"))
            Assert.True(File.Exists(Path.Combine(tax.Docs(Tax.Baker), "Scan 18.pdf")))
            Assert.Equal(2, File.ReadAllText(Path.Combine(tax.Docs(Tax.Baker), "Scan 17.dat")).Split({"Imported from"}, StringSplitOptions.None).Length)

            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Dialogs.WhileShowing(Sub() f.TSB_Link_File.PerformClick(), Tax.Choosing(outside))
            Assert.Equal("pdf" & outside, File.ReadAllText(Path.Combine(tax.Docs(Tax.Adams), "Scan 17.pdf.DLF")))
            Pick(f, "Scan 17.pdf")
            f.OpenDocumentToolStripMenuItem.PerformClick()
            Assert.Equal({outside}, tax.Opened())
        End Using
    End Sub

    ' Copy to a location takes the document and its .dat, logging the export in one and the
    ' import in the other.
    <Fact>
    Public Sub CopyToLocation()
        Dim tax As New Tax()
        Dim target = Path.Combine(tax.Root, "W2 for bank.pdf")
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Pick(f, "W2")
            Dialogs.WhileShowing(Sub() f.CopyToLocation_LVW.PerformClick(), Tax.Choosing(target))
            Assert.True(File.Exists(target))
            Assert.Contains("Imported from " & Path.Combine(tax.Docs(Tax.Adams), "W2.pdf"), File.ReadAllText(Path.Combine(tax.Root, "W2 for bank.dat")))
            Assert.Contains("Exported to " & tax.Root, File.ReadAllText(Path.Combine(tax.Docs(Tax.Adams), "W2.dat")))
        End Using
    End Sub

    ' Copy to the clipboard and paste into another folder (with its .dat, logged); cut and
    ' paste moves the file.
    <Fact>
    Public Sub ClipboardCopyCutPaste()
        Dim tax As New Tax()
        Dim general = Path.Combine(tax.Root, "BELRITEC14", "DDM", "GENERAL")
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Pick(f, "W2")
            f.CopyToClipboardToolStripMenuItem.PerformClick()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(0)
            f.TSB_Paste.PerformClick()
            Assert.True(File.Exists(Path.Combine(general, "W2.pdf")))
            Assert.Contains("Copied from", File.ReadAllText(Path.Combine(general, "W2.dat")))
            Assert.True(File.Exists(Path.Combine(tax.Docs(Tax.Adams), "W2.pdf")))

            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Pick(f, "1099-B")
            f.TSB_Cut.PerformClick()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(0).Nodes(0)
            f.TSB_Paste.PerformClick()
            Assert.False(File.Exists(Path.Combine(tax.Docs(Tax.Adams), "1099-B.pdf")))
            Assert.True(File.Exists(Path.Combine(general, "Forms", "1099-B.pdf")))
        End Using
    End Sub

    ' Rename keeps the extension and takes the .dat along; delete removes the file.
    <Fact>
    Public Sub RenameAndDeleteDocument()
        Dim tax As New Tax()
        Dim docs = tax.Docs(Tax.Adams)
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Pick(f, "W2")
            Dialogs.WhileShowing(Sub() f.RenameDocumentToolStripMenuItem.PerformClick(), Typing("W2 Acme"))
            Assert.True(File.Exists(Path.Combine(docs, "W2 Acme.pdf")))
            Assert.Contains("Document Renamed from W2.pdf", File.ReadAllText(Path.Combine(docs, "W2 Acme.dat")))
            Pick(f, "1099-B")
            Dim seen = Dialogs.WhileShowing(Sub() f.DeleteDocumentToolStripMenuItem.PerformClick(), Sub(d) d.Close())
            Assert.False(File.Exists(Path.Combine(docs, "1099-B.pdf")))
            Assert.Equal({"W2 Acme"}, Names(f))
        End Using
    End Sub

    ' Properties show the description and save what is typed and the status picked; the
    ' status menu sets the status.
    <Fact>
    Public Sub PropertiesAndStatus()
        Dim tax As New Tax()
        Dim dat = Path.Combine(tax.Docs(Tax.Adams), "W2.dat")
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Pick(f, "W2")
            Dim shown As String = Nothing
            Dialogs.WhileShowing(Sub() f.PropertiesToolStripMenuItem.PerformClick(), Sub(d)
                                                                                    Dim p = DirectCast(d, DisplayProperties)
                                                                                    shown = p.DescRTB.Text
                                                                                    p.StatusCombo.Items.AddRange({"", "Received", "In Progress", "Reviewed", "Signed"})
                                                                                    p.StatusCombo.SelectedIndex = 4
                                                                                    p.DescRTB.Text = "Corrected W-2"
                                                                                    p.OKButton.PerformClick()
                                                                                End Sub)
            Assert.Equal("W-2 from Acme Corp", shown)
            Assert.StartsWith("Description, ""Corrected W-2"", ""4""", File.ReadAllText(dat))
            Assert.Equal("Corrected W-2", f.DdmListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "W2").SubItems(3).Text)
            Pick(f, "W2")
            f.StatusToolStripMenuItem.DropDownItems.Add("Reviewed")
            f.StatusToolStripMenuItem.DropDownItems(1).PerformClick()
            Assert.Matches("^Description, +""Corrected W-2"", *""1""", File.ReadAllText(dat))
        End Using
    End Sub
End Class
