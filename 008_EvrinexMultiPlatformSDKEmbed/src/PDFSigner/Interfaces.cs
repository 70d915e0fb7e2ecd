using System;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner
{
    /// <summary>
    /// What a signer sets on PDFSign.Signature and what PDFVerify.GetSignatureInfo reads back.
    /// </summary>
    public interface ISignatureInfo
    {
        string SignerName { get; set; }
        string Reason { get; set; }
        string Location { get; set; }
        DateTime SignDateTime { get; }
        string Filter { get; }
        string SubFilter { get; }
        string FieldType { get; }
        string Contents { get; }
        Byte[] PKCS7 { get; }
        string Reserved { set; }
    }

    /// <summary>
    /// The PKCS#12 store (PFX bytes and password) that PDFSign.Sign signs with.
    /// </summary>
    public interface IStoreInfo
    {
        StoreTypes StoreType { get; set; }
        Byte[] PFXData { get; set; }
        string Password { get; set; }
    }

    /// <summary>
    /// The signer's certificate (DER) for PreSign and PostSign.
    /// </summary>
    public interface ICertificateInfo
    {
        Byte[] CertificateData { get; set; }
    }

    public enum StoreTypes
    {
        PFX
    }

    /// <summary>
    /// A full signature, or initials (which show the image only).
    /// </summary>
    public enum SignatureActions
    {
        Sign,
        Initial
    }
}
