using System;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner
{
    /// <summary>
    /// The SignatureInfo class is the wrapper that contains signature-specific details within the PKCS#1 PAdES signature container,
    /// including signer identification and cryptographic information. It provides access to signature metadata such as signer name,
    /// signing of reason and location, signature timestamp, and cryptographic components
    /// </summary>
    internal class SignatureInfo : ISignatureInfo
    {
        /// <summary>
        /// Signer name, reason and location are public read-write; the rest are filled only through
        /// the internal setters.
        /// </summary>
        private string _signerName;       // Name of signatory
        private string _reason;           // Purpose of signing
        private string _location;         // Where the signing occurred
        /// <summary>
        /// Left as DateTime.MinValue until SetSignDateTime is called.
        /// </summary>
        private DateTime _signDateTime;   // When the signature was applied
        private string _filter;           // Security handler name
        private string _subFilter;        // Signature encoding format
        private string _fieldType;        // Type identifier for signature field
        private string _contents;         // Signature data
        /// <summary>
        /// Stored by reference as given; there is no copy.
        /// </summary>
        private Byte[] _pkcs7;            // Raw PKCS#7 signature bytes
        /// <summary>
        /// Write-only through the interface; it is read back only by GetReserved, which is
        /// internal.
        /// </summary>
        private string _reserved;         // Reserved metadata

        /// <inheritdoc/>
        public string SignerName { get => _signerName; set => _signerName = value; }

        /// <inheritdoc/>
        public string Reason { get => _reason; set => _reason = value; }

        /// <inheritdoc/>
        public string Location { get => _location; set => _location = value; }

        /// <inheritdoc/>
        public DateTime SignDateTime { get => _signDateTime; }

        /// <inheritdoc/>
        public string Filter { get => _filter; }

        /// <inheritdoc/>
        public string SubFilter { get => _subFilter; }

        /// <inheritdoc/>
        public string FieldType { get => _fieldType; }

        /// <inheritdoc/>
        public string Contents { get => _contents; }

        /// <inheritdoc/>
        public Byte[] PKCS7 { get => _pkcs7; }

        /// <inheritdoc/>
        public string Reserved { set => _reserved = value; }

        /// <summary>
        /// Sets the date and time when the signature was applied.
        /// </summary>
        /// <param name="signDateTime">The signing timestamp.</param>
        internal void SetSignDateTime(DateTime signDateTime) { _signDateTime = signDateTime; }

        /// <summary>
        /// Sets the security handler name.
        /// </summary>
        /// <param name="filter">The filter name to set.</param>
        internal void SetFilter(string filter) { _filter = filter; }

        /// <summary>
        /// Sets the signature encoding format.
        /// </summary>
        /// <param name="subFilter">The sub-filter format to set.</param>
        internal void SetSubFilter(string subFilter) { _subFilter = subFilter; }

        /// <summary>
        /// Sets the type identifier for the signature field.
        /// </summary>
        /// <param name="fieldType">The field type to set.</param>
        internal void SetFieldType(string fieldType) { _fieldType = fieldType; }

        /// <summary>
        /// Sets the signature data.
        /// </summary>
        /// <param name="contents">The signature content to set.</param>
        internal void SetContents(string contents) { _contents = contents; }

        /// <summary>
        /// Sets the raw PKCS#7 signature bytes.
        /// </summary>
        /// <param name="pkcs7">The PKCS#7 signature bytes to set.</param>
        internal void SetPKCS7(Byte[] pkcs7) { _pkcs7 = pkcs7; }

        /// <summary>
        /// Gets the reserved metadata.
        /// </summary>
        /// <returns>The reserved metadata string.</returns>
        internal string GetReserved() { return _reserved; }

    }
}
