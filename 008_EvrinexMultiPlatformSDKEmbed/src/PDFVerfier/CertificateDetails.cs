using System;
using System.Linq;

namespace Evrinex.MultiPlatformSDK.Embed.PDFVerfier
{
    /// <summary>
    /// Represents the details of an X509 certificate used for digital signatures in PDF verification.
    /// This class contains properties that describe the certificate's issuer, validity period, public key information,
    /// serial number, hash, version number, and other relevant details.
    /// </summary>
    internal class CertificateDetails : ICertificateDetails
    {
        /// <summary>
        /// Every field is filled only through the internal setters below, so outside callers see
        /// read-only values.
        /// </summary>
        private string _issuedTo;             // Entity to whom the certificate was issued
        private string _issuer;               // Certificate authority that issued this certificate
        private string _thumbprint;           // Hash value used to identify this certificate
        /// <summary>
        /// Left as DateTime.MinValue until SetBeginDate is called; the same holds for the end date.
        /// </summary>
        private DateTime _beginDate;          // Start of certificate validity period
        private DateTime _endDate;            // End of certificate validity period
        private string _serialNumber;         // Unique number assigned by the issuer
        /// <summary>
        /// Stays zero until SetVersionNumber is called.
        /// </summary>
        private int _versionNumber;           // X.509 version number
        private string _publicKey;            // Certificate's public key in base64 format
        private string _publicKeyAlgorithm;   // Algorithm used for the public key (e.g., RSA)
        private string _signatureAlgorithm;   // Algorithm used to sign the certificate
        /// <summary>
        /// The setter stores the array reference it is given, so a later change to that array shows
        /// through this getter.
        /// </summary>
        private byte[] _rawCertificateData;   // Raw binary data of the complete certificate

        /// <inheritdoc/>
        public string IssuedTo { get => _issuedTo; }

        /// <inheritdoc/>
        public string Issuer { get => _issuer; }

        /// <inheritdoc/>
        public string Thumbprint { get => _thumbprint; }

        /// <inheritdoc/>
        public DateTime BeginDate { get => _beginDate; }

        /// <inheritdoc/>
        public DateTime EndDate { get => _endDate; }

        /// <inheritdoc/>
        public string SerialNumber { get => _serialNumber; }

        /// <inheritdoc/>
        public int VersionNumber { get => _versionNumber; }

        /// <inheritdoc/>
        public string PublicKey { get => _publicKey; }

        /// <inheritdoc/>
        public string PublicKeyAlgorithm { get => _publicKeyAlgorithm; }

        /// <inheritdoc/>
        public string SignatureAlgorithm { get => _signatureAlgorithm; }

        /// <inheritdoc/>
        public byte[] RawCertificateData { get => _rawCertificateData; }

        /// <summary>
        /// Sets the entity to whom the certificate was issued.
        /// </summary>
        /// <param name="issuedTo">The name of the certificate recipient.</param>
        internal void SetIssuedTo(string issuedTo) { _issuedTo = issuedTo; }

        /// <summary>
        /// Sets the certificate authority that issued this certificate.
        /// </summary>
        /// <param name="issuer">The name of the certificate issuer.</param>
        internal void SetIssuer(string issuer) { _issuer = issuer; }

        /// <summary>
        /// Sets the hash value used to identify this certificate.
        /// </summary>
        /// <param name="thumbprint">The certificate thumbprint.</param>
        internal void SetThumbprint(string thumbprint) { _thumbprint = thumbprint; }

        /// <summary>
        /// Sets the start of the certificate validity period.
        /// </summary>
        /// <param name="beginDate">The certificate's valid-from date.</param>
        internal void SetBeginDate(DateTime beginDate) { _beginDate = beginDate; }

        /// <summary>
        /// Sets the end of the certificate validity period.
        /// </summary>
        /// <param name="endDate">The certificate's expiration date.</param>
        internal void SetEndDate(DateTime endDate) { _endDate = endDate; }

        /// <summary>
        /// Sets the unique number assigned to this certificate by its issuer.
        /// </summary>
        /// <param name="serialNumber">The certificate serial number.</param>
        internal void SetSerialNumber(string serialNumber) { _serialNumber = serialNumber; }

        /// <summary>
        /// Sets the X.509 version number of the certificate format.
        /// </summary>
        /// <param name="versionNumber">The certificate version number.</param>
        internal void SetVersionNumber(int versionNumber) { _versionNumber = versionNumber; }

        /// <summary>
        /// Sets the certificate's public key in base64 format.
        /// </summary>
        /// <param name="publicKey">The base64-encoded public key.</param>
        internal void SetPublicKey(string publicKey) { _publicKey = publicKey; }

        /// <summary>
        /// Sets the algorithm used for the public key.
        /// </summary>
        /// <param name="publicKeyAlgorithm">The public key algorithm (e.g., RSA).</param>
        internal void SetPublicKeyAlgorithm(string publicKeyAlgorithm) { _publicKeyAlgorithm = publicKeyAlgorithm; }

        /// <summary>
        /// Sets the algorithm used to sign the certificate.
        /// </summary>
        /// <param name="signatureAlgorithm">The signature algorithm (e.g., SHA256withRSA).</param>
        internal void SetSignatureAlgorithm(string signatureAlgorithm) { _signatureAlgorithm = signatureAlgorithm; }

        /// <summary>
        /// Sets the raw binary data of the complete certificate.
        /// </summary>
        /// <param name="rawCertificateData">The raw certificate data as a byte array.</param>
        internal void SetRawCertificateData(byte[] rawCertificateData) { _rawCertificateData = rawCertificateData; }
    }
}
