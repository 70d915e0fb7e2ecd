namespace Evrinex.MultiPlatformSDK.Embed.PDFVerfier
{
    /// <summary>
    /// Represents the details of a certificate verification result in a digitally signed PDF document.
    /// This class provides information about whether the signer's certificate has been verified and the reason for the result.
    /// </summary>
    internal class CertificateVerificationDetails : ICertificateVerificationDetails
    {
        /// <summary>
        /// Read-only from outside; only the internal setters change these values.
        /// </summary>
        private CertificateVerificationResults _result; // Outcome of verification process
        /// <summary>
        /// Null until SetMessage is called.
        /// </summary>
        private string _message;                        // Detailed explanation of the verification outcome

        /// <inheritdoc/>
        public CertificateVerificationResults Result { get => _result; }

        /// <inheritdoc/>
        public string Message { get => _message; }

        /// <summary>
        /// Sets the result of the certificate verification process.
        /// </summary>
        /// <param name="result">The verification result to set.</param>
        internal void SetResult(CertificateVerificationResults result) { _result = result; }

        /// <summary>
        /// Sets the detailed explanation of the verification outcome.
        /// </summary>
        /// <param name="message">The verification message to set.</param>
        internal void SetMessage(string message) { _message = message; }
    }
}
