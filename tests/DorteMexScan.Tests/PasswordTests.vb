Imports System.IO
Imports DorteMex
Imports PdfSharp.Pdf.IO

''' <summary>
''' The password dialog as the cabinets open it (New TypePassword(file, type).ShowDialog()), over
''' the Quick PDF stand-in for PDFs and the Word and Excel stand-ins for DOC and XLS.
''' </summary>
Public Class PasswordTests
    Private ReadOnly root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ' Opens the dialog, types the passwords, presses Save and closes the messages it shows; returns
    ' their titles and whether the old-password box was offered.
    Private Shared Function Protect(file As String, type As DortemexStatus.FileType, oldPass As String, newPass As String) As (Seen As List(Of String), AskedOld As Boolean)
        Dim askedOld As Boolean
        Using dlg As New TypePassword(file, type)
            Dim seen = Dialogs.WhileShowing(Sub() dlg.ShowDialog(),
                                            Sub(d)
                                                If d IsNot dlg Then d.Close() : Return
                                                askedOld = dlg.OldPass.Visible
                                                dlg.OldPass.Text = oldPass
                                                dlg.NewPass.Text = newPass
                                                dlg.NewPass2.Text = newPass
                                                dlg.BeginInvoke(Sub()
                                                                    dlg.SaveBTN.PerformClick()
                                                                    If dlg.Visible Then dlg.Close()
                                                                End Sub)
                                            End Sub)
            Return (seen.Except({"Password Protection"}).ToList(), askedOld)
        End Using
    End Function

    Private Shared Function OpensWith(pdf As String, password As String) As Boolean
        Try
            Return PdfReader.Open(pdf, password, PdfDocumentOpenMode.Import) IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Set, a wrong old password (refused, file kept), change, remove; hasPassword follows.
    <Fact>
    Public Sub PdfPasswordIsSetChangedAndRemoved()
        Dim pdf = Path.Combine(root, "return.pdf")
        Using doc As New PdfSharp.Pdf.PdfDocument()
            doc.AddPage()
            doc.Save(pdf)
        End Using
        Dim pdfType = DortemexStatus.FileType.PDF

        Dim first = Protect(pdf, pdfType, "", "first1")
        Assert.Empty(first.Seen)
        Assert.False(first.AskedOld)
        Assert.True(TypePassword.hasPassword(pdf, pdfType))
        Assert.False(OpensWith(pdf, ""))
        Assert.True(OpensWith(pdf, "first1"))

        Dim wrong = Protect(pdf, pdfType, "nope", "other")
        Assert.Equal({"PDF Error"}, wrong.Seen)
        Assert.True(wrong.AskedOld)
        Assert.True(OpensWith(pdf, "first1"))

        Assert.Empty(Protect(pdf, pdfType, "first1", "second2").Seen)
        Assert.False(OpensWith(pdf, "first1"))
        Assert.True(OpensWith(pdf, "second2"))

        Assert.Empty(Protect(pdf, pdfType, "second2", "").Seen)
        Assert.False(TypePassword.hasPassword(pdf, pdfType))
        Assert.True(OpensWith(pdf, ""))

        ' A file the library cannot encrypt is kept as it was.
        Dim damaged = Path.Combine(root, "damaged.pdf")
        File.WriteAllText(damaged, "not a pdf")
        Assert.Equal({"PDF Error"}, Protect(damaged, pdfType, "", "first1").Seen)
        Assert.Equal("not a pdf", File.ReadAllText(damaged))

        ' A blank password for an unprotected file is refused and the file kept.
        Assert.Equal({"Missing Password"}, Protect(pdf, pdfType, "", "").Seen)
        Assert.True(OpensWith(pdf, ""))
    End Sub

    ' The same through Word (DOC) and Excel (XLS): the content survives every step.
    <Theory>
    <InlineData(DortemexStatus.FileType.DOC, "letter.doc")>
    <InlineData(DortemexStatus.FileType.XLS, "sheet.xls")>
    Public Sub OfficePasswordIsSetChangedAndRemoved(type As DortemexStatus.FileType, name As String)
        Dim file = Path.Combine(root, name)
        IO.File.WriteAllText(file, "the content")

        Dim first = Protect(file, type, "", "first1")
        Assert.Empty(first.Seen)
        Assert.False(first.AskedOld)
        Assert.True(TypePassword.hasPassword(file, type))
        Assert.NotEqual("the content", IO.File.ReadAllText(file))

        Dim wrong = Protect(file, type, "nope", "other")
        Assert.Equal({"Bad Password"}, wrong.Seen)
        Assert.True(wrong.AskedOld)
        Assert.True(TypePassword.hasPassword(file, type))

        Assert.Empty(Protect(file, type, "first1", "second2").Seen)
        Assert.True(TypePassword.hasPassword(file, type))
        Assert.Empty(Protect(file, type, "second2", "").Seen)
        Assert.False(TypePassword.hasPassword(file, type))
        Assert.Equal("the content", IO.File.ReadAllText(file))
    End Sub
End Class
