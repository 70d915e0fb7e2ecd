Imports System.IO
Imports System.Reflection
Imports DocumentManager
Imports PdfSharp.Pdf

''' <summary>The jobs that go through the stand-ins: password, mail, scanner, Quick PDF, CD burner.</summary>
Public Class DeviceTests
    ''' <summary>
    ''' Selects each list item whose text is among names and clears all others, then returns the
    ''' first selected item. When nothing matches, SelectedItems(0) throws.
    ''' </summary>
    Private Shared Function Pick(f As DDM, ParamArray names As String()) As ListViewItem
        For Each i As ListViewItem In f.DdmListView1.Items
            i.Selected = names.Contains(i.Text)
        Next
        Return f.DdmListView1.SelectedItems(0)
    End Function

    ''' <summary>
    ''' The first control of type T within d whose text, with ampersands removed, equals text. An
    ''' empty text finds a control that has none yet, such as the name combo in the scan window.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(d As Control, text As String) As T
        Return All(d).OfType(Of T)().First(Function(c) c.Text.Replace("&", "") = text)
    End Function

    ''' <summary>
    ''' One blank page, with an optional top-level bookmark pointing to it.
    ''' </summary>
    Private Shared Sub MakePdf(file As String, Optional bookmark As String = Nothing)
        Using doc As New PdfDocument()
            Dim page = doc.AddPage()
            If bookmark IsNot Nothing Then doc.Outlines.Add(bookmark, page)
            doc.Save(file)
        End Using
    End Sub

    ' A text file's password goes into its .dat header; then rename asks for it and a
    ' wrong one three times stops it, and open goes ahead with the right one. A PDF gets its
    ' password through Quick PDF.
    <Fact>
    Public Sub PasswordProtectionAndGate()
        Dim tax As New Tax()
        Dim general = Path.Combine(tax.Root, "BELRITEC14", "DDM", "GENERAL", "Forms")
        Using f = tax.Open()
            ' Selects the first child folder of the first tree node, where the Engagement letter
            ' text document is listed.
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(0).Nodes(0)
            Pick(f, "Engagement letter")
            Dialogs.WhileShowing(Sub() f.LVWPasswordProtection.PerformClick(), Sub(d)
                                                                              ' A text document gets CreateFilePassword, and the
                                                                              ' new password is typed twice.
                                                                              Dim p = DirectCast(d, CreateFilePassword)
                                                                              p.NewPass.Text = "zeta9"
                                                                              p.NewPass2.Text = "zeta9"
                                                                              p.SaveBTN.PerformClick()
                                                                          End Sub)
            ' With a password set, the document's .dat file begins with Chr(1).
            Assert.StartsWith(Chr(1), File.ReadAllText(Path.Combine(general, "Engagement letter.dat")))
            Dim shown = Dialogs.WhileShowing(Sub()
                                                 Pick(f, "Engagement letter")
                                                 f.RenameDocumentToolStripMenuItem.PerformClick()
                                             End Sub, Sub(d)
                                                          If TypeOf d IsNot EnterFilePassword Then d.Close() : Return
                                                          Dim p = DirectCast(d, EnterFilePassword)
                                                          For i = 1 To 3
                                                              p.PassTXT.Text = "zeta"
                                                              Dialogs.WhileShowing(Sub() p.OKBTN.PerformClick(), Sub(m) m.Close())
                                                          Next
                                                      End Sub)
            ' After three wrong tries, no Rename Document window comes up.
            Assert.DoesNotContain("Rename Document", shown)
            Dialogs.WhileShowing(Sub()
                                     Pick(f, "Engagement letter")
                                     f.OpenDocumentToolStripMenuItem.PerformClick()
                                 End Sub, Sub(d)
                                              ' The right password lets Open go ahead, and Opened
                                              ' lists the .txt that was opened.
                                              Dim p = DirectCast(d, EnterFilePassword)
                                              p.PassTXT.Text = "zeta9"
                                              p.OKBTN.PerformClick()
                                          End Sub)
            Assert.Equal({Path.Combine(general, "Engagement letter.txt")}, tax.Opened())

            ' The second top node holds the Adams documents, where 1099-B.pdf is.
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
            Pick(f, "1099-B")
            Dialogs.WhileShowing(Sub() f.LVWPasswordProtection.PerformClick(), Sub(d)
                                                                              ' A PDF gets the TypePassword window instead of
                                                                              ' CreateFilePassword.
                                                                              Dim p = DirectCast(d, TypePassword)
                                                                              p.NewPass.Text = "k7"
                                                                              p.NewPass2.Text = "k7"
                                                                              p.SaveBTN.PerformClick()
                                                                          End Sub)
            ' hasPassword checks the PDF file itself for the password.
            Assert.True(TypePassword.hasPassword(Path.Combine(tax.Docs(Tax.Adams), "1099-B.pdf"), DDM.FileType.PDF))
        End Using
    End Sub

    ' The selected documents go to the mail program (Simple MAPI) as attachments, logged.
    <Fact>
    Public Sub EmailAsAttachments()
        Dim tax As New Tax()
        Dim outbox = Path.Combine(tax.Root, "outbox")
        ' The mail is written as .eml files into a folder under Root, and the Finally clears the
        ' variable so that no later test sees it.
        Environment.SetEnvironmentVariable("SIMPLEMAPI_OUTBOX", outbox)
        Try
            Using f = tax.Open()
                f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
                Pick(f, "W2", "1099-B")
                f.TSB_Email.PerformClick()
                ' Single requires exactly one message, so both documents go as attachments of the
                ' same mail.
                Dim mail = File.ReadAllText(Directory.GetFiles(outbox, "*.eml").Single())
                Assert.Contains("filename=""W2.pdf""", mail)
                Assert.Contains("filename=""1099-B.pdf""", mail)
                ' The W2's .dat records the mailing.
                Assert.Contains("Document E-mailed", File.ReadAllText(Path.Combine(tax.Docs(Tax.Adams), "W2.dat")))
            End Using
        Finally
            Environment.SetEnvironmentVariable("SIMPLEMAPI_OUTBOX", Nothing)
        End Try
    End Sub

    ' A flatbed scan makes a new PDF in the folder; a feeder scan appended to a PDF adds
    ' its pages.
    <Fact>
    Public Sub ScanIntoFolderAndAppend()
        Dim tax As New Tax()
        Dim lease = Path.Combine(tax.Docs(Tax.Baker), "Lease.pdf")
        Using f = tax.Open()
            ' The third top node is the Baker folder, where Lease.pdf is expected.
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(2)
            Pick(f, "W2")
            Dialogs.WhileShowing(Sub() f.TSB_USE_SCANNER_BED.PerformClick(), Sub(d)
                                                                            If d.Text <> "Scan Input" Then d.Close() : Return
                                                                            ' The combo with no text yet takes the new
                                                                            ' document's name, "Lease".
                                                                            Find(Of ComboBox)(d, "").Text = "Lease"
                                                                            Find(Of RadioButton)(d, ".PDF").Checked = True
                                                                            Find(Of Button)(d, "Scan").PerformClick()
                                                                        End Sub)
            Assert.True(File.Exists(lease))
            ' The page count before the feeder scan, to compare with after it.
            Dim pages = PdfSharp.Pdf.IO.PdfReader.Open(lease, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount
            Pick(f, "Lease")
            ' Lease is selected, so the feeder scan is appended to it rather than made into a new
            ' file.
            Dialogs.WhileShowing(Sub() f.UseDocumentFeederToolStripMenuItem2.PerformClick(), Sub(d)
                                                                                            If d.Text <> "Scan Input" Then d.Close() : Return
                                                                                            Find(Of RadioButton)(d, ".PDF").Checked = True
                                                                                            Find(Of Button)(d, "Scan").PerformClick()
                                                                                        End Sub)
            Assert.True(PdfSharp.Pdf.IO.PdfReader.Open(lease, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount > pages)
        End Using
    End Sub

    ' Right-click a PDF, merge it with a second: the bookmarked one comes first and the
    ' merged file takes its name; the other is gone.
    <Fact>
    Public Sub MergeTwoPdfs()
        Dim tax As New Tax()
        Dim docs = tax.Docs(Tax.Baker)
        ' Cover has no bookmark, and Return has one.
        MakePdf(Path.Combine(docs, "Cover.pdf"))
        MakePdf(Path.Combine(docs, "Return.pdf"), "Return")
        Using f = tax.Open()
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(2)
            Dim cover = Pick(f, "Cover", "Return")
            ' A point 2,2 inside the bounds of the first selected item.
            Dim at = cover.Bounds.Location + New Size(2, 2)
            ' The private mouse handler is invoked by reflection with a right click at that point,
            ' as the list view would raise it, before the menu item is pressed.
            GetType(DDM).GetMethod("DdmListView1_MouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f.DdmListView1, New MouseEventArgs(MouseButtons.Right, 1, at.X, at.Y, 0)})
            f.MergeFilesToolStripMenuItem.PerformClick()
            ' Only Return.pdf is left, holding both one-page files and Return's single bookmark.
            Assert.False(File.Exists(Path.Combine(docs, "Cover.pdf")))
            Using merged = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(docs, "Return.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Assert.Equal(2, merged.PageCount)
                Assert.Equal(1, merged.Outlines.Count)
            End Using
        End Using
    End Sub

    ' Copy to CD puts the selected files on the disc (the IMAPI2 stand-in's folder) and
    ' removes its burn folder.
    <Fact>
    Public Sub CopyToCD()
        Dim tax As New Tax()
        Dim disc = Path.Combine(tax.Root, "disc")
        ' The copied files are expected in a folder under Root, and the variable is cleared in
        ' Finally.
        Environment.SetEnvironmentVariable("IMAPI2_DISC_FOLDER", disc)
        Try
            Using f = tax.Open()
                f.DdmTree1.SelectedNode = f.DdmTree1.Nodes(1)
                Pick(f, "W2")
                Dim shown = Dialogs.WhileShowing(Sub() f.CopyToCDToolStripMenuItem.PerformClick(), Sub(d) d.Close())
                ' The copy shows no window.
                Assert.Empty(shown)
                Assert.True(File.Exists(Path.Combine(disc, "W2.pdf")))
                ' The DDMTempBurnFolder in the Adams folder is gone once the copy ends.
                Assert.False(Directory.Exists(Path.Combine(tax.Docs(Tax.Adams), "DDMTempBurnFolder")))
            End Using
        Finally
            Environment.SetEnvironmentVariable("IMAPI2_DISC_FOLDER", Nothing)
        End Try
    End Sub

    ' F10 opens the selected folder in the file manager.
    <Fact>
    Public Sub F10OpensTheFolder()
        Dim tax As New Tax()
        Using f = tax.Open()
            ' Selects the top node whose path is the Baker documents folder.
            f.DdmTree1.SelectedNode = f.DdmTree1.Nodes.Cast(Of TreeNode)().First(Function(n) f.DdmTree1.getPathFromNode(n) = tax.Docs(Tax.Baker))
            ' The private key handler is invoked by reflection with F10, as the form would raise
            ' it.
            GetType(DDM).GetMethod("DDM_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, New KeyEventArgs(Keys.F10)})
            ' Opened lists exactly the Baker folder.
            Assert.Equal({tax.Docs(Tax.Baker)}, tax.Opened())
        End Using
    End Sub
End Class
