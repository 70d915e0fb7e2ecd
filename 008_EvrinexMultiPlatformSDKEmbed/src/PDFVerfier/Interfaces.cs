/*
 * Declares the shapes of PDFVerify's answers: a signature check with its outcome, message and
 * revision numbers; a certificate check's pass or fail with a message; and the signing
 * certificate's fields, raw bytes included. The two enums hold the outcomes those checks report.
 */
using System;

namespace Evrinex.MultiPlatformSDK.Embed.PDFVerfier
{
    /// <summary>
    /// PDFVerify.VerifySignature's answer.
    /// </summary>
    public interface ISignatureVerificationDetails
    {
        SignatureVerificationResults Result { get; }
        string Message { get; }
        int Revision { get; }
        int TotalRevisions { get; }
    }

    /// <summary>
    /// PDFVerify.VerifyCertificate's answer.
    /// </summary>
    public interface ICertificateVerificationDetails
    {
        CertificateVerificationResults Result { get; }
        string Message { get; }
    }

    /// <summary>
    /// PDFVerify.GetCertificateDetails' answer: the signing certificate.
    /// </summary>
    public interface ICertificateDetails
    {
        string IssuedTo { get; }
        string Issuer { get; }
        string Thumbprint { get; }
        DateTime BeginDate { get; }
        DateTime EndDate { get; }
        string SerialNumber { get; }
        int VersionNumber { get; }
        string PublicKey { get; }
        string PublicKeyAlgorithm { get; }
        string SignatureAlgorithm { get; }
        byte[] RawCertificateData { get; }
    }

    /// <summary>
    /// Three outcomes: one for an invalid signature and two for a valid one, split by whether the
    /// document changed.
    /// </summary>
    public enum SignatureVerificationResults
    {
        SignatureInvalid,
        SignatureValidDocumentNotChanged,
        SignatureValidDocumentChanged
    }

    public enum CertificateVerificationResults
    {
        VerificationPassed,
        VerificationFailed
    }
}
