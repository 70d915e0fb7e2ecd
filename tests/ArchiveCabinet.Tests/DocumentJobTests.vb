Imports System.IO
Imports System.Reflection
Imports DocumentManager
Imports PdfSharp.Pdf

''' <summary>
''' The document jobs through DDM's own menus on a copy of the sample
''' cabinets. Documents open through xdg-open; here a stand-in xdg-open first on PATH writes down
''' what it was given.
''' </summary>
Public Class DocumentJobTests
    Implements IDisposable

    Private ReadOnly cab As New Cabinet()
    Private ReadOnly openLog As String = Path.Combine(cab.Root, "opened.txt")
    Private ReadOnly oldPath As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly ddm As DDM
    Private Const Adams As String = "CLIENTS\A\Adams, Ann (1234)\Tax\2014"
    Private Const Policies As String = "OFFICE\Policies\2014"

    Public Sub New()
        Dim bin = Directory.CreateDirectory(Path.Combine(cab.Root, "bin")).FullName
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & openLog & "'" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        ddm = cab.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ddm.Dispose()
        Environment.SetEnvironmentVariable("PATH", oldPath)
    End Sub

    Private Function Folder(treePath As String) As String
        Return Path.Combine(cab.Data, treePath.Replace("\", Path.DirectorySeparatorChar))
    End Function

    Private Function Dat(treePath As String, name As String) As String
        Return File.ReadAllText(Path.Combine(Folder(treePath), name & ".dat"))
    End Function

    Private Function Pick(ParamArray names As String()) As ListViewItem
        ddm.DdmListView1.SelectedItems.Clear()
        For Each i As ListViewItem In ddm.DdmListView1.Items
            i.Selected = names.Contains(i.Text)
        Next
        Return ddm.DdmListView1.SelectedItems(0)
    End Function

    Private Function Names() As String()
        Return ddm.DdmListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray()
    End Function

    Private Function Opened() As String()
        Pump(Function() File.Exists(openLog), 5)
        Threading.Thread.Sleep(300)
        Return If(File.Exists(openLog), File.ReadAllLines(openLog), {})
    End Function

    ''' <summary>Answers Mono's file dialog with a full file name.</summary>
    Private Shared Function Choosing(fileName As String) As Action(Of Form)
        Return Sub(d)
                   If TypeOf d Is DDM Then Return
                   Dim box = All(d).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   box.Text = fileName
                   All(d).OfType(Of Button)().First(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", ""))).PerformClick()
               End Sub
    End Function

    Private Shared Sub MakePdf(file As String, Optional bookmark As String = Nothing)
        Using doc As New PdfDocument()
            Dim page = doc.AddPage()
            If bookmark IsNot Nothing Then doc.Outlines.Add(bookmark, page)
            doc.Save(file)
        End Using
    End Sub

    ' The File menu's new text file (then opened), Word document and Excel workbook land in
    ' the selected folder with the extension the code gives them.
    <Fact>
    Public Sub NewTextWordAndExcelFiles()
        cab.Node(ddm, Policies)
        Dialogs.WhileShowing(Sub() ddm.NewTextFileToolStripMenuItem.PerformClick(), Typing("Notes"))
        Dialogs.WhileShowing(Sub() ddm.NewWordFileToolStripMenuItem.PerformClick(), Typing("Memo"))
        Dialogs.WhileShowing(Sub() ddm.NewExcelFileToolStripMenuItem.PerformClick(), Typing("Budget"))
        For Each f In {"Notes.TXT", "Memo.DOC", "Budget.XLSX"}
            Assert.True(File.Exists(Path.Combine(Folder(Policies), f)), f)
        Next
        Assert.Equal({Path.Combine(Folder(Policies), "Notes.TXT")}, Opened())
        Assert.Equal({"Budget", "Memo", "Notes", "Office policy"}, Names())
        ' A name already there is refused and selected.
        Dim shown = Dialogs.WhileShowing(Sub() ddm.NewTextFileToolStripMenuItem.PerformClick(), Typing("Notes"))
        Assert.Contains("Belritec Document Manager", shown)
    End Sub

    ' Open a document (its .dat logs it), import a file, link one (.DLF) and open the
    ' file the link names.
    <Fact>
    Public Sub OpenImportAndLink()
        cab.Node(ddm, Adams)
        Pick("W-2 Acme Corp")
        ddm.OpenDocumentToolStripMenuItem.PerformClick()
        Assert.Equal({Path.Combine(Folder(Adams), "W-2 Acme Corp.pdf")}, Opened())
        Assert.Contains("""Document Opened.""", Dat(Adams, "W-2 Acme Corp"))

        Dim outside = Path.Combine(cab.Root, "Scan 17.pdf")
        MakePdf(outside)
        cab.Node(ddm, Policies)
        Dialogs.WhileShowing(Sub() ddm.TSB_Import.PerformClick(), Choosing(outside))
        Assert.True(File.Exists(Path.Combine(Folder(Policies), "Scan 17.pdf")))
        Assert.Contains("Imported from " & outside, Dat(Policies, "Scan 17"))
        ' Imported again beside a new file: the name already there is refused, the new one comes in.
        Dim another = Path.Combine(cab.Root, "Scan 18.pdf")
        MakePdf(another)
        Dialogs.WhileShowing(Sub() ddm.TSB_Import.PerformClick(), Choosing("""" & outside & """ """ & another & """"))
        Assert.True(File.Exists(Path.Combine(Folder(Policies), "Scan 18.pdf")))
        Assert.Equal(2, Dat(Policies, "Scan 17").Split({"Imported from"}, StringSplitOptions.None).Length)

        cab.Node(ddm, Adams)
        Dialogs.WhileShowing(Sub() ddm.TSB_Link_File.PerformClick(), Choosing(outside))
        Assert.Equal("pdf" & outside, File.ReadAllText(Path.Combine(Folder(Adams), "Scan 17.pdf.DLF")))
        File.Delete(openLog)
        Pick("Scan 17.pdf")
        ddm.OpenDocumentToolStripMenuItem.PerformClick()
        Assert.Equal({outside}, Opened())
    End Sub

    ' Copy to a location takes the document and its .dat, logging the export in one and
    ' the import in the other.
    <Fact>
    Public Sub CopyToLocation()
        cab.Node(ddm, Adams)
        Pick("W-2 Acme Corp")
        Dim target = Path.Combine(cab.Root, "W-2 for bank.pdf")
        Dialogs.WhileShowing(Sub() ddm.CopyToLocation_LVW.PerformClick(), Choosing(target))
        Assert.True(File.Exists(target))
        Assert.Contains("Imported from " & Path.Combine(Folder(Adams), "W-2 Acme Corp.pdf"), File.ReadAllText(Path.Combine(cab.Root, "W-2 for bank.dat")))
        Assert.Contains("Exported to " & cab.Root, Dat(Adams, "W-2 Acme Corp"))
    End Sub

    ' Copy and paste leaves the file where it was; cut and paste moves it, .dat and all.
    <Fact>
    Public Sub ClipboardCopyCutAndPaste()
        cab.Node(ddm, Adams)
        Pick("W-2 Acme Corp")
        ddm.CopyToClipboardToolStripMenuItem.PerformClick()
        cab.Node(ddm, Policies)
        ddm.TSB_Paste.PerformClick()
        Assert.Contains("W-2 Acme Corp", Names())
        Assert.Contains("Copied from", Dat(Policies, "W-2 Acme Corp"))
        Assert.True(File.Exists(Path.Combine(Folder(Adams), "W-2 Acme Corp.pdf")))

        cab.Node(ddm, Adams)
        Pick("1099-B Brokerage")
        ddm.TSB_Cut.PerformClick()
        cab.Node(ddm, Policies)
        ddm.TSB_Paste.PerformClick()
        Assert.Contains("1099-B Brokerage", Names())
        Assert.False(File.Exists(Path.Combine(Folder(Adams), "1099-B Brokerage.pdf")))
        Assert.Contains("Cut from", Dat(Policies, "1099-B Brokerage"))
    End Sub

    ' Rename takes the .dat along and logs it; delete removes the file (no Recycle Bin here).
    <Fact>
    Public Sub RenameAndDeleteADocument()
        cab.Node(ddm, Adams)
        Pick("W-2 Acme Corp")
        Dialogs.WhileShowing(Sub() ddm.RenameDocumentToolStripMenuItem.PerformClick(), Typing("W-2 Acme 2014"))
        Assert.Equal({"1099-B Brokerage", "Form 8879 signed", "W-2 Acme 2014"}, Names())
        Assert.Contains("Document Renamed from W-2 Acme Corp.pdf", Dat(Adams, "W-2 Acme 2014"))

        Pick("1099-B Brokerage")
        ddm.DeleteDocumentToolStripMenuItem.PerformClick()
        Assert.False(File.Exists(Path.Combine(Folder(Adams), "1099-B Brokerage.pdf")))
        Assert.Equal({"Form 8879 signed", "W-2 Acme 2014"}, Names())
    End Sub

    ' Properties shows the audit log and keeps a new description. (The statuses come from
    ' DocumentStatus.txt beside the program, Application.StartupPath: here the test host's folder,
    ' which has none; the blank first item that file's list always has is given, so that OK adds
    ' no new status to that folder, and the status index is 0.)
    <Fact>
    Public Sub PropertiesKeepTheDescription()
        cab.Node(ddm, Adams)
        Pick("W-2 Acme Corp")
        Dim log As String() = Nothing
        Dialogs.WhileShowing(Sub() ddm.PropertiesToolStripMenuItem.PerformClick(),
                             Sub(d)
                                 Dim p = DirectCast(d, DisplayProperties)
                                 log = p.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                                 Assert.Equal("W-2 from Acme Corp", p.DescRTB.Text)
                                 p.StatusCombo.Items.Add("")
                                 p.DescRTB.Text = "Corrected ""W-2""" & vbLf & "from Acme"
                                 p.OKButton.PerformClick()
                             End Sub)
        Assert.Equal({"New File"}, log)
        ' A quote or a line break would end the record early, so they are written as ' and a space.
        Assert.StartsWith("Description, ""Corrected 'W-2' from Acme"", ""0""", Dat(Adams, "W-2 Acme Corp"))
        Assert.Equal("Corrected 'W-2' from Acme", Pick("W-2 Acme Corp").SubItems(3).Text)

        ' An empty .dat gets the description as its first line.
        File.WriteAllText(Path.Combine(Folder(Adams), "1099-B Brokerage.dat"), "")
        Pick("1099-B Brokerage")
        Dialogs.WhileShowing(Sub() ddm.PropertiesToolStripMenuItem.PerformClick(),
                             Sub(d)
                                 Dim p = DirectCast(d, DisplayProperties)
                                 p.StatusCombo.Items.Add("")
                                 p.DescRTB.Text = "Brokerage 1099"
                                 p.OKButton.PerformClick()
                             End Sub)
        Assert.StartsWith("Description, ""Brokerage 1099"", ""0""", Dat(Adams, "1099-B Brokerage"))
    End Sub

    ' A text file's password goes into its .dat header, above the lines the .dat had, and then
    ' open, rename, delete and properties ask for it first; a wrong one three times stops them. A
    ' file whose .dat has no header opens without asking.
    <Fact>
    Public Sub DatPasswordGatesTheFile()
        cab.Node(ddm, Policies)
        Pick("Office policy")
        Dim lines = Dat(Policies, "Office policy") & """Document Opened."",""1-5-2015 09:00:00"",""pat""" & vbCrLf
        File.WriteAllText(Path.Combine(Folder(Policies), "Office policy.dat"), lines)
        Dialogs.WhileShowing(Sub() ddm.LVWPasswordProtection.PerformClick(),
                             Sub(d)
                                 Dim p = DirectCast(d, CreateFilePassword)
                                 p.NewPass.Text = "zeta9"
                                 p.NewPass2.Text = "zeta9"
                                 p.SaveBTN.PerformClick()
                             End Sub)
        Assert.StartsWith(Chr(1), Dat(Policies, "Office policy"))
        Assert.EndsWith(vbCrLf & lines, Dat(Policies, "Office policy"))

        Dim asked = 0
        Dim shown = Dialogs.WhileShowing(Sub()
                                             Pick("Office policy")
                                             ddm.RenameDocumentToolStripMenuItem.PerformClick()
                                         End Sub,
                                         Sub(d)
                                             If TypeOf d IsNot EnterFilePassword Then d.Close() : Return
                                             asked += 1
                                             Dim p = DirectCast(d, EnterFilePassword)
                                             For i = 1 To 3
                                                 p.PassTXT.Text = "zeta"
                                                 Dialogs.WhileShowing(Sub() p.OKBTN.PerformClick(), Sub(m) m.Close())
                                             Next
                                         End Sub)
        Assert.Equal(1, asked)
        Assert.DoesNotContain("Rename Document", shown)

        Dialogs.WhileShowing(Sub()
                                 Pick("Office policy")
                                 ddm.OpenDocumentToolStripMenuItem.PerformClick()
                             End Sub,
                             Sub(d)
                                 Dim p = DirectCast(d, EnterFilePassword)
                                 p.PassTXT.Text = "zeta9"
                                 p.OKBTN.PerformClick()
                             End Sub)
        Assert.Equal({Path.Combine(Folder(Policies), "Office policy.txt")}, Opened())

        cab.Node(ddm, Adams)
        File.Delete(openLog)
        shown = Dialogs.WhileShowing(Sub()
                                         Pick("W-2 Acme Corp")
                                         ddm.OpenDocumentToolStripMenuItem.PerformClick()
                                     End Sub, Sub(d) d.Close())
        Assert.Empty(shown)
        Assert.Single(Opened())
    End Sub

    ' A PDF gets its password through Quick PDF (the list then says Encrypted), a Word
    ' document through Word.
    <Fact>
    Public Sub PdfAndWordPasswords()
        cab.Node(ddm, Adams)
        Pick("1099-B Brokerage")
        Dim typing = Sub(d As Form)
                         Dim p = DirectCast(d, TypePassword)
                         Assert.False(p.OldPass.Visible)
                         p.NewPass.Text = "k7"
                         p.NewPass2.Text = "k7"
                         p.SaveBTN.PerformClick()
                     End Sub
        Dialogs.WhileShowing(Sub() ddm.LVWPasswordProtection.PerformClick(), typing)
        Assert.Equal("Encrypted .pdf File", Pick("1099-B Brokerage").SubItems(1).Text)
        Assert.True(TypePassword.hasPassword(Path.Combine(Folder(Adams), "1099-B Brokerage.pdf"), DDM.FileType.PDF))

        cab.Node(ddm, Policies)
        Dialogs.WhileShowing(Sub() ddm.NewWordFileToolStripMenuItem.PerformClick(), Dialogs.Typing("Memo"))
        Pick("Memo")
        Dialogs.WhileShowing(Sub() ddm.LVWPasswordProtection.PerformClick(), typing)
        Assert.True(TypePassword.hasPassword(Path.Combine(Folder(Policies), "Memo.DOC"), DDM.FileType.DOC))
    End Sub

    ' Right-click a PDF, merge it with a second: the bookmarked one comes first and the
    ' merged file takes its name; the other is gone.
    <Fact>
    Public Sub MergeTwoPdfs()
        cab.Node(ddm, Policies)
        MakePdf(Path.Combine(Folder(Policies), "Cover.pdf"))
        MakePdf(Path.Combine(Folder(Policies), "Return.pdf"), "Return")
        ddm.DdmListView1.ShowFiles(Folder(Policies))
        Dim cover = Pick("Cover", "Return")
        Dim at = cover.Bounds.Location + New Size(2, 2)
        GetType(DDM).GetMethod("DdmListView1_MouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ddm, {ddm.DdmListView1, New MouseEventArgs(MouseButtons.Right, 1, at.X, at.Y, 0)})
        ddm.MergeFilesToolStripMenuItem.PerformClick()
        Assert.Equal({"Office policy", "Return"}, Names())
        Using merged = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(Folder(Policies), "Return.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(2, merged.PageCount)
            Assert.Equal(1, merged.Outlines.Count)
        End Using
    End Sub

    ' Help > Help System hands the help file beside the program to the desktop's opener.
    <Fact>
    Public Sub HelpOpensTheHelpFile()
        ddm.HelpSystemF1ToolStripMenuItem.PerformClick()
        Assert.Equal({Path.Combine(cab.Prog, "DMS.CHM")}, Opened())
    End Sub

    ' Help > Video Tutorials opens the video in the browser.
    <Fact>
    Public Sub VideoLinkOpensInTheBrowser()
        ddm.PrintingReturnsToDDMToolStripMenuItem.PerformClick()
        Assert.Equal({"https://vimeo.com/80366139"}, Opened())
    End Sub
End Class
