using System;
using System.Drawing;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureAppearance
{
    /// <summary>
    /// The AppearanceInfo class contains information about the visual appearance of a digital signature,
    /// including the signature image, text display preferences, and metadata control.
    /// </summary>
    internal class AppearanceInfo : IAppearanceInfo
    {
        /// <summary>
        /// New instances place the image beside the details unless a caller picks another option;
        /// the other fields start unset, so the bools are false and the image, data and text are
        /// null.
        /// </summary>
        private SignatureImageOptions _signatureImageOption = SignatureImageOptions.ImageBesideDetails; // Set a default image option
        private Image _signatureImage;      // The signature image to display (optional)
        /// <summary>
        /// Held next to SignatureImage as raw bytes; this class never converts between the two, so
        /// each is set and read on its own.
        /// </summary>
        private Byte[] _signatureData;      // The signed image byte data 
        private bool _showSignerName;       // Controls visibility of signer's identity
        private bool _showReason;           // Controls visibility of signing purpose/reason
        private bool _showLocation;         // Controls visibility of signing location
        /// <summary>
        /// Null unless assigned; nothing here trims or checks it.
        /// </summary>
        private string _customText;         // Additional custom text to display

        /// <inheritdoc/>
        public Image SignatureImage { get => _signatureImage; set => _signatureImage = value; }

        /// <inheritdoc/>
        public byte[] SignatureData { get => _signatureData; set => _signatureData = value; }

        /// <inheritdoc/>
        public SignatureImageOptions SignatureImageOption { get => _signatureImageOption; set => _signatureImageOption = value; }

        /// <inheritdoc/>
        public bool ShowSignerName { get => _showSignerName; set => _showSignerName = value; }

        /// <inheritdoc/>
        public bool ShowReason { get => _showReason; set => _showReason = value; }

        /// <inheritdoc/>
        public bool ShowLocation { get => _showLocation; set => _showLocation = value; }

        /// <inheritdoc/>
        public string CustomText { get => _customText; set => _customText = value; }
    }
}
