namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureFields
{
    /// <summary>
    /// Stores geometric information about a planned or existing signature field in a PDF document, 
    /// including position and dimensions.
    /// </summary>
    internal class SignatureFieldMetadata : ISignatureFieldMetadata
    {
        /// <summary>
        /// Coordinates are measured from the page's top-left: PDFSignField.Add flips StartingY
        /// against the page height before building the widget rectangle.
        /// </summary>
        private float _startingX; // X-coordinate of the signature field origin
        private float _startingY; // Y-coordinate of the signature field origin
        /// <summary>
        /// Add rejects a width or height of zero or less, and a field whose start plus size passes
        /// the page edge.
        /// </summary>
        private float _width;     // Width of the signature field
        private float _height;    // Height of the signature field

        /// <inheritdoc/>
        public float StartingX { get => _startingX; set => _startingX = value; }

        /// <inheritdoc/>
        public float StartingY { get => _startingY; set => _startingY = value; }

        /// <inheritdoc/>
        public float Width { get => _width; set => _width = value; }

        /// <inheritdoc/>
        public float Height { get => _height; set => _height = value; }
    }
}
