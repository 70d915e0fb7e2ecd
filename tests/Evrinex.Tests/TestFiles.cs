/*
 * Builds the inputs the PDF signing tests need at run time. It makes a one-page PDF with
 * iTextSharp, adds one signature field to it through PDFSignField, and makes PKCS#12 files holding
 * a fresh 2048-bit RSA key with a self-signed BouncyCastle certificate. Every PFX is protected
 * with the shared Password constant, which the tests pass back to the signer. The name-and-expiry
 * Pfx overload always makes a new file, while the other two hand out one PFX built on first use.
 */
using Xunit;
using System;
using System.IO;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureFields;

/// <summary>A one-page PDF and a self-signed PFX, made at test time.</summary>
static class TestFiles
{
    public const string Password = "test-pass";

    /// <summary>
    /// A null page means Letter size, 612 by 792 points. The paragraph text is what the tamper test
    /// searches for in the signed bytes.
    /// </summary>
    public static byte[] Pdf(Rectangle page = null)
    {
        var ms = new MemoryStream();
        var doc = new Document(page ?? PageSize.Letter);
        PdfWriter.GetInstance(doc, ms);
        doc.Open();
        doc.Add(new Paragraph("Engagement letter"));
        // Close has to come before ToArray, because closing the document is when the writer
        // finishes the PDF in the stream.
        doc.Close();
        return ms.ToArray();
    }

    public static byte[] PdfWithField(string name)
    {
        // Every field made here sits on page 1 at x = 72, y = 600, 200 by 60 points, inside a
        // Letter page.
        var field = new PDFSignField(Pdf()) { FieldName = name, PageNumber = 1 };
        field.FieldMetadata.StartingX = 72; field.FieldMetadata.StartingY = 600;
        field.FieldMetadata.Width = 200; field.FieldMetadata.Height = 60;
        Assert.True(field.Add(), field.ErrorMessage);
        return field.GetDocument();
    }

    /// <summary>A PFX holding an RSA key and its self-signed certificate (CN=<paramref name="cn"/>).</summary>
    public static byte[] Pfx(string cn, DateTime notAfter, out X509Certificate cert, out AsymmetricKeyParameter key)
    {
        var gen = new RsaKeyPairGenerator();
        gen.Init(new KeyGenerationParameters(new SecureRandom(), 2048));
        AsymmetricCipherKeyPair pair = gen.GenerateKeyPair();
        var name = new X509Name("CN=" + cn);
        var cg = new X509V3CertificateGenerator();
        // The serial comes from the current tick count, so certificates made at different moments
        // get different serials.
        cg.SetSerialNumber(BigInteger.ValueOf(DateTime.Now.Ticks));
        cg.SetIssuerDN(name);
        cg.SetSubjectDN(name);
        // Validity starts one year before notAfter, so passing yesterday as notAfter yields a
        // certificate that is already expired.
        cg.SetNotBefore(notAfter.AddYears(-1));
        cg.SetNotAfter(notAfter);
        cg.SetPublicKey(pair.Public);
        // Issuer and subject are the same name and the certificate is signed with its own private
        // key, which makes it self-signed.
        cert = cg.Generate(new Asn1SignatureFactory("SHA256WITHRSA", pair.Private));
        key = pair.Private;
        Pkcs12Store store = new Pkcs12StoreBuilder().Build();
        // The key is stored under the alias "signer" with a chain of just its own certificate.
        store.SetKeyEntry("signer", new AsymmetricKeyEntry(pair.Private), new[] { new X509CertificateEntry(cert) });
        var ms = new MemoryStream();
        store.Save(ms, Password.ToCharArray(), new SecureRandom());
        return ms.ToArray();
    }

    static byte[] preparerPfx;
    static X509Certificate preparerCert;
    static AsymmetricKeyParameter preparerKey;

    /// <summary>One valid "Pat Preparer" PFX, made once (key generation is slow under Mono).</summary>
    public static byte[] Pfx(out X509Certificate cert, out AsymmetricKeyParameter key)
    {
        // The first call generates the key and certificate. Later calls return the same bytes,
        // certificate and key, so every test signs as the same identity.
        if (preparerPfx == null) preparerPfx = Pfx("Pat Preparer", DateTime.UtcNow.AddYears(1), out preparerCert, out preparerKey);
        cert = preparerCert; key = preparerKey;
        return preparerPfx;
    }

    public static byte[] Pfx() => Pfx(out _, out _);
}
