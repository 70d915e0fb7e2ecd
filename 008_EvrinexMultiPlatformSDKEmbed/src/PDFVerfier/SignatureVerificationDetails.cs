namespace Evrinex.MultiPlatformSDK.Embed.PDFVerfier
{
    /// <summary>
    /// Represents the details of signature verification results in a digitally signed PDF document.
    /// This class provides information about whether a signature has been verified,
    /// including the verification result, any associated message, and the document revision number.
    /// </summary>
    internal class SignatureVerificationDetails : ISignatureVerificationDetails
    {
        /// <summary>
        /// Values are set only through the internal setters below.
        /// </summary>
        private SignatureVerificationResults _result; // Outcome of the verification process
        private string _message;                      // Detailed explanation of the verification outcome
        /// <summary>
        /// Holds whatever SetRevision is given; nothing here checks that it does not exceed the
        /// total revisions.
        /// </summary>
        private int _revision;                        // Document revision number being verified
        /// <summary>
        /// Zero until SetTotalRevisions is called.
        /// </summary>
        private int _totalRevisions;                  // Total number of revisions in the document

        /// <inheritdoc/>
        public SignatureVerificationResults Result { get => _result; }

        /// <inheritdoc/>
        public string Message { get => _message; }

        /// <inheritdoc/>
        public int Revision { get => _revision; }

        /// <inheritdoc/>
        public int TotalRevisions { get => _totalRevisions; }

        /// <summary>
        /// Sets the result of the signature verification process.
        /// </summary>
        /// <param name="result">The verification result to set (Succeeded, Failed, etc.).</param>
        internal void SetResult(SignatureVerificationResults result) { _result = result; }

        /// <summary>
        /// Sets the detailed explanation of the verification outcome.
        /// </summary>
        /// <param name="message">The verification message to set.</param>
        internal void SetMessage(string message) { _message = message; }

        /// <summary>
        /// Sets the document revision number being verified.
        /// </summary>
        /// <param name="revision">The revision number to set.</param>
        internal void SetRevision(int revision) { _revision = revision; }

        /// <summary>
        /// Sets the total number of revisions in the document.
        /// </summary>
        /// <param name="totalRevisions">The total number of revisions to set.</param>
        internal void SetTotalRevisions(int totalRevisions) { _totalRevisions = totalRevisions; }
    }
}
