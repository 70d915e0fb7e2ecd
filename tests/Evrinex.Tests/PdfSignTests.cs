/*
 * Exercises the PDF signing library end to end on in-memory documents. Fields are added with
 * PDFSignField and signed through PDFSign, either in one call or as a PreSign/PostSign pair whose
 * signature comes from an external RSA key. Results are checked with PDFVerify, and a few details
 * are read through iTextSharp's own PdfReader. Documents are built fresh for every test by
 * TestFiles, while the signing PFX is one cached identity shared by all tests. The helper Sign
 * fixes the order every one-call signing follows: load the PFX and password, apply the test's
 * settings, sign, and fail with the library's error text if no bytes come back.
 */
using Xunit;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using Evrinex.MultiPlatformSDK.Embed.PDFSigner;
using Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureAppearance;
using Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureFields;
using Evrinex.MultiPlatformSDK.Embed.PDFVerfier;
using Evrinex.MultiPlatformSDK.Embed.PDFSignatureDictionaries;

public class PdfSignTests
{
    /// <summary>
    /// setUp runs after the store is filled and before Sign, so a callback can set appearance,
    /// reason or custom dictionaries, and anything it writes to Store replaces the PFX or password
    /// set just above.
    /// </summary>
    static byte[] Sign(byte[] pdf, string field, byte[] pfx, Action<PDFSign> setUp = null)
    {
        var sign = new PDFSign(pdf);
        sign.Store.PFXData = pfx;
        sign.Store.Password = TestFiles.Password;
        setUp?.Invoke(sign);
        byte[] signed = sign.Sign(field);
        // Sign signals failure with null rather than an exception, so ErrorMessage is passed as
        // the assertion message to show why in the test output.
        Assert.True(signed != null, sign.ErrorMessage);
        return signed;
    }

    [Fact]
    public void AddedFieldIsListedUnsigned()
    {
        // The name holds '@' and '=' and must be listed back exactly as written.
        byte[] pdf = TestFiles.PdfWithField("Pat@Form8879=pat");
        var verify = new PDFVerify(pdf);
        Assert.Equal(new List<string> { "Pat@Form8879=pat" }, verify.GetUnsignedSignatureFieldNames());
        // With no signed fields the verifier returns null, not an empty list; the unsigned list
        // behaves the same way after signing.
        Assert.Null(verify.GetSignedSignatureFieldNames());
        // The name just added now counts as a duplicate in this document.
        Assert.True(PDFSignField.IsDuplicateFieldName(pdf, "Pat@Form8879=pat"));
    }

    /// <summary>
    /// A Letter page is 612 by 792 points: the first case starts at x = -1, the second ends at 500
    /// + 200 = 700 &gt; 612, and the third has zero width.
    /// </summary>
    [Theory]
    [InlineData(-1f, 600f, 200f, 60f)]   // off the page's left edge
    [InlineData(500f, 600f, 200f, 60f)]  // past the right edge of a 612pt page
    [InlineData(72f, 600f, 0f, 60f)]     // no width
    public void FieldOutsideThePageIsRefused(float x, float y, float w, float h)
    {
        var field = new PDFSignField(TestFiles.Pdf()) { FieldName = "Sig1", PageNumber = 1 };
        field.FieldMetadata.StartingX = x; field.FieldMetadata.StartingY = y;
        field.FieldMetadata.Width = w; field.FieldMetadata.Height = h;
        // Add reports a refusal by returning false and setting ErrorMessage rather than by
        // throwing.
        Assert.False(field.Add());
        Assert.NotNull(field.ErrorMessage);
    }

    [Fact]
    public void FieldIsPlacedFromTheCornerOfAPageBoxAwayFromTheOrigin()
    {
        // The page box runs from (100,100) to (712,892). With x = 72, y = 100 and a 200 by 60
        // field, the expected corners are llx = 100 + 72 = 172, urx = 172 + 200 = 372, ury = 892 -
        // 100 = 792 and lly = 792 - 60 = 732. StartingX is therefore measured from the box's left
        // edge and StartingY down from its top edge.
        var field = new PDFSignField(TestFiles.Pdf(new iTextSharp.text.Rectangle(100, 100, 712, 892))) { FieldName = "Sig1", PageNumber = 1 };
        field.FieldMetadata.StartingX = 72; field.FieldMetadata.StartingY = 100;
        field.FieldMetadata.Width = 200; field.FieldMetadata.Height = 60;
        Assert.True(field.Add(), field.ErrorMessage);
        // GetFieldPositions returns five floats per widget: page number, then the lower-left and
        // upper-right corners.
        float[] place = new iTextSharp.text.pdf.PdfReader(field.GetDocument()).AcroFields.GetFieldPositions("Sig1"); // page, llx, lly, urx, ury
        Assert.Equal(new[] { 1f, 172f, 732f, 372f, 792f }, place);
    }

    [Fact]
    public void DuplicateFieldOrMissingPageIsRefused()
    {
        // Both refusals use one document that already holds Sig1 on its only page. The first is
        // refused for its duplicate name, the second for asking for page 2. A nonzero size keeps
        // the size check from being the cause.
        byte[] pdf = TestFiles.PdfWithField("Sig1");
        var again = new PDFSignField(pdf) { FieldName = "Sig1", PageNumber = 1 };
        again.FieldMetadata.Width = 10; again.FieldMetadata.Height = 10;
        Assert.False(again.Add());
        var page2 = new PDFSignField(pdf) { FieldName = "Sig2", PageNumber = 2 };
        page2.FieldMetadata.Width = 10; page2.FieldMetadata.Height = 10;
        Assert.False(page2.Add());
    }

    [Fact]
    public void SignWithTextAppearanceVerifiesAndReadsBack()
    {
        byte[] pfx = TestFiles.Pfx();
        byte[] signed = Sign(TestFiles.PdfWithField("Sig1"), "Sig1", pfx, s =>
        {
            s.Signature.Reason = "Return prepared";
            s.Signature.Location = "Office";
            s.Appearance.ShowSignerName = true;
            s.Appearance.ShowReason = true;
            // The dictionary's Name is the key used to read it back from the signed file further
            // down.
            var dict = new PDFSignDictionary { Name = "Practice" };
            Assert.True(dict.AddItem("Preparer", "P0012345"));
            Assert.True(s.AddCustomDictionary(dict));
        });
        var verify = new PDFVerify(signed);
        ISignatureVerificationDetails result = verify.VerifySignature("Sig1");
        // This result means the signature covers the whole file as read.
        Assert.Equal(SignatureVerificationResults.SignatureValidDocumentNotChanged, result.Result);
        Assert.Equal(new List<string> { "Sig1" }, verify.GetSignedSignatureFieldNames());
        Assert.Null(verify.GetUnsignedSignatureFieldNames());
        // The signer name is the certificate's CN set in TestFiles.Pfx.
        Assert.Equal("Pat Preparer", verify.GetSignerName("Sig1"));
        ISignatureInfo info = verify.GetSignatureInfo("Sig1");
        Assert.Equal("Return prepared", info.Reason);
        Assert.Equal("adbe.pkcs7.detached", info.SubFilter);
        // The digest algorithm is read through iTextSharp's verifier and must be SHA256 on the
        // one-call path, unlike the 20-byte SHA-1 hash that PreSign yields.
        Assert.Equal("SHA256", new iTextSharp.text.pdf.PdfReader(signed).AcroFields.VerifySignature("Sig1").GetHashAlgorithm());
        Assert.Contains("Pat Preparer", verify.GetCertificateDetails("Sig1").IssuedTo);
        Assert.Equal("P0012345", verify.GetCustomDictionary("Sig1", "Practice").GetItem("Preparer"));
        // Revision 1 is the first signed revision of the file, here the only one.
        Assert.Equal("Sig1", verify.GetRevisionFieldName(1));
    }

    [Theory]
    [InlineData(SignatureImageOptions.ImageOnly)]
    [InlineData(SignatureImageOptions.ImageBesideDetails)]
    [InlineData(SignatureImageOptions.ImageBehindDetails)]
    public void SignWithImageAppearanceVerifies(SignatureImageOptions option)
    {
        // A white bitmap with one drawn stroke gives the appearance a non-blank image for each
        // placement option.
        var bmp = new Bitmap(300, 90);
        using (Graphics g = Graphics.FromImage(bmp)) { g.Clear(Color.White); g.DrawLine(Pens.Black, 10, 70, 290, 20); }
        byte[] signed = Sign(TestFiles.PdfWithField("Sig1"), "Sig1", TestFiles.Pfx(), s =>
        {
            s.Appearance.SignatureImage = bmp;
            s.Appearance.SignatureImageOption = option;
        });
        Assert.Equal(SignatureVerificationResults.SignatureValidDocumentNotChanged, new PDFVerify(signed).VerifySignature("Sig1").Result);
        // Spaces are stripped so that "/Subtype /Image" and "/Subtype/Image" both match. A match
        // shows that an image object was written into the file.
        Assert.Contains("/Subtype/Image", System.Text.Encoding.ASCII.GetString(signed).Replace(" ", ""));
    }

    [Fact]
    public void PreSignThenPostSignWithAnExternalKeyVerifies()
    {
        byte[] pdf = TestFiles.PdfWithField("Sig1");
        TestFiles.Pfx(out var cert, out var key);
        // PreSign needs only the public certificate, not the private key; it returns a document
        // prepared for signing and exposes the hash to sign.
        var pre = new PDFSign(pdf);
        pre.Certificate.CertificateData = cert.GetEncoded();
        byte[] presigned = pre.PreSign("Sig1");
        Assert.True(presigned != null, pre.ErrorMessage);
        // 20 bytes is the SHA-1 digest length, which is why the external signer below uses SHA1.
        Assert.Equal(20, pre.ContentHash.Length);

        // The external signer: RSA over the SHA1 content hash.
        var rsa = Org.BouncyCastle.Security.DotNetUtilities.ToRSA((Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters)key);
        // SignHash signs the given digest without hashing it again, using PKCS#1 v1.5 padding.
        byte[] rsaSignature = rsa.SignHash(pre.ContentHash, HashAlgorithmName.SHA1, RSASignaturePadding.Pkcs1);

        // PostSign starts from the presigned bytes and is handed back the same ContentHash along
        // with the raw RSA signature.
        var post = new PDFSign(presigned);
        post.Certificate.CertificateData = cert.GetEncoded();
        byte[] signed = post.PostSign(pre.ContentHash, rsaSignature, "Sig1");
        Assert.True(signed != null, post.ErrorMessage);
        Assert.Equal(SignatureVerificationResults.SignatureValidDocumentNotChanged, new PDFVerify(signed).VerifySignature("Sig1").Result);

        var wrong = new PDFSign(presigned);
        wrong.Certificate.CertificateData = cert.GetEncoded();
        // A zero-filled signature of the right length still embeds without error, so the failure
        // shows up only at verification.
        byte[] forged = wrong.PostSign(pre.ContentHash, new byte[rsaSignature.Length], "Sig1");
        Assert.Equal(SignatureVerificationResults.SignatureInvalid, new PDFVerify(forged).VerifySignature("Sig1").Result);
    }

    [Fact]
    public void TamperedDocumentFailsVerification()
    {
        byte[] signed = Sign(TestFiles.PdfWithField("Sig1"), "Sig1", TestFiles.Pfx());
        // Code page 28591 (ISO-8859-1) maps each byte to one char, so a string index equals a byte
        // offset into signed.
        string text = System.Text.Encoding.GetEncoding(28591).GetString(signed);
        int at = text.IndexOf("Engagement", StringComparison.Ordinal);
        // If the paragraph text cannot be found as plain bytes, the page's /MediaBox entry serves
        // as a byte inside the signed range instead.
        if (at < 0) at = text.IndexOf("/MediaBox", StringComparison.Ordinal);
        Assert.True(at > 0);
        // Flipping the lowest bit of one covered byte changes the digest, so the signature no
        // longer matches the content.
        signed[at + 1] ^= 0x01;
        var result = new PDFVerify(signed).VerifySignature("Sig1");
        Assert.Equal(SignatureVerificationResults.SignatureInvalid, result.Result);
    }

    [Fact]
    public void SecondSignatureLeavesTheFirstValidButChanged()
    {
        byte[] pfx = TestFiles.Pfx();
        byte[] once = Sign(TestFiles.PdfWithField("Sig1"), "Sig1", pfx);
        // The second field is added to the already signed file at x = 300, clear of Sig1, which
        // spans x = 72 to 272.
        var second = new PDFSignField(once) { FieldName = "Sig2", PageNumber = 1 };
        second.FieldMetadata.StartingX = 300; second.FieldMetadata.StartingY = 600;
        second.FieldMetadata.Width = 200; second.FieldMetadata.Height = 60;
        Assert.True(second.Add(), second.ErrorMessage);
        byte[] twice = Sign(second.GetDocument(), "Sig2", pfx);
        var verify = new PDFVerify(twice);
        // Sig1 stays valid for the revision it signed, but the bytes appended after it mark the
        // document as changed; Sig2 covers the whole file.
        Assert.Equal(SignatureVerificationResults.SignatureValidDocumentChanged, verify.VerifySignature("Sig1").Result);
        Assert.Equal(SignatureVerificationResults.SignatureValidDocumentNotChanged, verify.VerifySignature("Sig2").Result);
    }

    [Fact]
    public void SigningIsRefusedForASignedFieldAnExpiredCertificateOrAWrongPassword()
    {
        byte[] pfx = TestFiles.Pfx();
        byte[] signed = Sign(TestFiles.PdfWithField("Sig1"), "Sig1", pfx);

        var again = new PDFSign(signed) { };
        again.Store.PFXData = pfx; again.Store.Password = TestFiles.Password;
        Assert.Null(again.Sign("Sig1"));
        // Re-signing a signed field fails with this exact message.
        Assert.Equal("The specified signature field has already been signed.", again.ErrorMessage);

        var expired = new PDFSign(TestFiles.PdfWithField("Sig1"));
        // The certificate's notAfter is yesterday, so it is already expired when signing is
        // attempted.
        expired.Store.PFXData = TestFiles.Pfx("Old", DateTime.UtcNow.AddDays(-1), out _, out _);
        expired.Store.Password = TestFiles.Password;
        Assert.Null(expired.Sign("Sig1"));
        Assert.Contains("Expired", expired.ErrorMessage);

        var badPassword = new PDFSign(TestFiles.PdfWithField("Sig1"));
        badPassword.Store.PFXData = pfx; badPassword.Store.Password = "wrong";
        Assert.Null(badPassword.Sign("Sig1"));
        // A wrong PFX password is reported through ErrorMessage, and Sign returns null.
        Assert.Contains("Invalid information", badPassword.ErrorMessage);
    }

    [Fact]
    public void SignedFieldCannotBeDeletedButAnUnsignedOneCan()
    {
        byte[] pdf = TestFiles.PdfWithField("Sig1");
        var field = new PDFSignField(pdf) { FieldName = "Sig1" };
        // Deleting the only unsigned field leaves no unsigned fields, which is reported as null.
        Assert.True(field.Delete(), field.ErrorMessage);
        Assert.Null(new PDFVerify(field.GetDocument()).GetUnsignedSignatureFieldNames());

        byte[] signed = Sign(pdf, "Sig1", TestFiles.Pfx());
        var signedField = new PDFSignField(signed) { FieldName = "Sig1" };
        // Deleting a field that holds a signature is refused.
        Assert.False(signedField.Delete());
    }

    [Fact]
    public void CertificateVerifiesOnlyWhenItsRootIsInTheMachineStore()
    {
        // The certificate is self-signed, so it is its own root.
        byte[] pfx = TestFiles.Pfx(out var cert, out _);
        byte[] signed = Sign(TestFiles.PdfWithField("Sig1"), "Sig1", pfx);

        ICertificateVerificationDetails untrusted = new PDFVerify(signed).VerifyCertificate("Sig1");
        // Without its root in a trusted store, chain verification fails.
        Assert.Equal(CertificateVerificationResults.VerificationFailed, untrusted.Result);

        var root = new X509Certificate2(cert.GetEncoded());
        // The root is added to the LocalMachine Root store, and the finally block removes it again
        // even if the assertion fails, so the store returns to its former content.
        var store = new X509Store(StoreName.Root, StoreLocation.LocalMachine);
        store.Open(OpenFlags.ReadWrite);
        store.Add(root);
        try
        {
            ICertificateVerificationDetails trusted = new PDFVerify(signed).VerifyCertificate("Sig1");
            Assert.Equal(CertificateVerificationResults.VerificationPassed, trusted.Result);
        }
        finally
        {
            store.Remove(root);
            store.Close();
        }
    }
}
