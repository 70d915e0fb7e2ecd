using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner
{
    /// <summary>
    /// CertificateInfo class implements the ICertificateInfo interface to securely transport certificate information from a PDF document to the signing mechanism. 
    /// It acts as a wrapper for both X509Certificate2 objects and raw certificate data bytes
    /// </summary>
    internal class CertificateInfo : ICertificateInfo
    {
        /// <summary>
        /// Stores the raw certificate data as a byte array.
        /// This private field is the actual storage for the certificate data that gets passed to the certificate signing process.
        /// </summary>
        private Byte[] _certificateData;

        /// <summary>
        /// Gets or sets the raw certificate data in byte format.
        /// This is the core property of the class that stores the byte array representing a certificate, including details such as signature method, certificate or public key, and thumbprint.
        /// <remarks>
        /// The getter returns the stored byte array without additional processing.
        /// The setter assigns a new byte array value to the internal _certificateData field.
        /// </remarks>
        /// </summary>
        public Byte[] CertificateData 
        { 
            // The array is stored and returned as the same reference, so changes to the caller's
            // array show through here.
            get => _certificateData; 
            set => _certificateData = value; 
        }
    }
}
