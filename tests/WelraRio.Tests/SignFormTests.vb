Imports System.IO
Imports Evrinex.MultiPlatformSDK.Embed.PDFSigner
Imports Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureFields
Imports Evrinex.MultiPlatformSDK.Embed.PDFVerfier
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.X509
Imports WelraRio

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SignFormTests
    ' The cabinets start WelraRio.exe "<pdf>||": it lists the PDF's signature fields and signs the
    ' chosen one with the preparer's certificate and signature bitmap, over the file.
    <Fact>
    Public Sub StartListsTheFieldsAndSignsTheChosenOne()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim pdf = Path.Combine(dir, "Letter.pdf")
        ' Two fields on page 1, with Pat's second, so it starts at X 72 + 228 = 300.
        File.WriteAllBytes(pdf, PdfWithFields("Ann@Form8879=ann", "Pat@Form8879=pat"))
        File.WriteAllBytes(Path.Combine(dir, "Preparer.pfx"), Pfx("Pat Preparer", "pfx-pass"))
        Using bmp As New Bitmap(300, 90)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawLine(Pens.Black, 10, 70, 290, 20)
            End Using
            bmp.Save(Path.Combine(dir, "Preparer.BMP"), Imaging.ImageFormat.Bmp)
        End Using

        ' The argument is the PDF path followed by "||", in the form the cabinets pass it.
        Using form As New SignForm(pdf & "||")
            ' The certificate file, its password and the signature bitmap are set on the form
            ' before Show.
            form.certificateFile = Path.Combine(dir, "Preparer.pfx")
            form.certificatePassword = "pfx-pass"
            form.signatureImage = Path.Combine(dir, "Preparer.BMP")
            form.Show()
            Assert.Equal({"Unsigned - Ann on Form8879", "Unsigned - Pat on Form8879"},
                         form.FieldList.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
            ' Selecting Pat's field fills PlaceLabel with its page, position and 200 x 60 size.
            form.FieldList.SelectedIndex = 1
            Assert.Equal("Page 1 at 300,132 (200 x 60)", form.PlaceLabel.Text)
            form.SignButton.PerformClick()
            ' Only the chosen field changes to Signed, and Ann's stays Unsigned.
            Assert.Equal({"Unsigned - Ann on Form8879", "Signed - Pat on Form8879"},
                         form.FieldList.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
            form.FieldList.SelectedIndex = 1
            ' Selecting a field that is already signed leaves the Sign button disabled.
            Assert.False(form.SignButton.Enabled)
        End Using
        ' The signed file on disk verifies as valid, with the document unchanged since signing,
        ' and the signer is the certificate's CN.
        Using verify As New PDFVerify(File.ReadAllBytes(pdf))
            Assert.Equal(SignatureVerificationResults.SignatureValidDocumentNotChanged, verify.VerifySignature("Pat@Form8879=pat").Result)
            Assert.Equal("Pat Preparer", verify.GetSignerName("Pat@Form8879=pat"))
        End Using
    End Sub

    ' A wrong certificate password is told and leaves the file as it was.
    <Fact>
    Public Sub WrongPasswordLeavesTheFileUnsigned()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim pdf = Path.Combine(dir, "Letter.pdf")
        ' The bytes are kept so the file can be compared byte for byte after the failed attempt.
        Dim original = PdfWithFields("Pat")
        File.WriteAllBytes(pdf, original)
        File.WriteAllBytes(Path.Combine(dir, "Preparer.pfx"), Pfx("Pat Preparer", "pfx-pass"))
        Using form As New SignForm(pdf & "||")
            form.certificateFile = Path.Combine(dir, "Preparer.pfx")
            form.certificatePassword = "wrong"
            ' The bitmap path does not exist either.
            form.signatureImage = Path.Combine(dir, "missing.BMP")
            form.Show()
            Dim seen = Dialogs.WhileShowing(Sub() form.SignButton.PerformClick(), Sub(d) d.Close())
            ' The wrong password brings up exactly one window, which is closed.
            Assert.Equal(1, seen.Count)
        End Using
        ' The file on disk is byte for byte what was written.
        Assert.Equal(original, File.ReadAllBytes(pdf))
    End Sub

    ''' <summary>
    ''' Builds a one-page Letter PDF with iTextSharp, then adds one signature field per name. Each
    ''' field works on the bytes the previous one returned.
    ''' </summary>
    Private Shared Function PdfWithFields(ParamArray names() As String) As Byte()
        Dim ms As New MemoryStream()
        Dim doc As New iTextSharp.text.Document(iTextSharp.text.PageSize.Letter)
        iTextSharp.text.pdf.PdfWriter.GetInstance(doc, ms)
        doc.Open()
        doc.Add(New iTextSharp.text.Paragraph("Engagement letter"))
        doc.Close()
        Dim pdf = ms.ToArray()
        ' Fields are 200 wide and start at 72, 300, 528 and so on, so the 228 step leaves 28
        ' points between them.
        Dim x = 72
        For Each name In names
            Dim field As New PDFSignField(pdf) With {.FieldName = name, .PageNumber = 1}
            field.FieldMetadata.StartingX = x
            field.FieldMetadata.StartingY = 600
            field.FieldMetadata.Width = 200
            field.FieldMetadata.Height = 60
            ' A failed Add fails the test with the library's error message.
            Assert.True(field.Add(), field.ErrorMessage)
            pdf = field.GetDocument()
            x += 228
        Next
        Return pdf
    End Function

    ' A self-signed certificate and its key in a PFX, made for the test.
    Private Shared Function Pfx(cn As String, password As String) As Byte()
        Dim gen As New RsaKeyPairGenerator()
        ' A 2048-bit RSA key pair.
        gen.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
        Dim pair = gen.GenerateKeyPair()
        Dim name As New Org.BouncyCastle.Asn1.X509.X509Name("CN=" & cn)
        Dim cg As New X509V3CertificateGenerator()
        ' The serial comes from the clock's ticks, so each call gives a different one.
        cg.SetSerialNumber(Org.BouncyCastle.Math.BigInteger.ValueOf(Now.Ticks))
        cg.SetIssuerDN(name)
        cg.SetSubjectDN(name)
        ' Valid from a day before now to a year after, so the certificate is valid at signing.
        cg.SetNotBefore(Date.UtcNow.AddDays(-1))
        cg.SetNotAfter(Date.UtcNow.AddYears(1))
        cg.SetPublicKey(pair.Public)
        Dim cert = cg.Generate(New Asn1SignatureFactory("SHA256WITHRSA", pair.Private))
        Dim store = New Pkcs12StoreBuilder().Build()
        ' The private key under the alias "signer", with the self-signed certificate as its
        ' one-element chain.
        store.SetKeyEntry("signer", New AsymmetricKeyEntry(pair.Private), {New X509CertificateEntry(cert)})
        Dim ms As New MemoryStream()
        ' The PFX is protected with the given password, so "wrong" cannot open it.
        store.Save(ms, password.ToCharArray(), New SecureRandom())
        Return ms.ToArray()
    End Function
End Class
