/*
 * Declares the settings that shape how a signature looks on the page: the image, as an Image or as
 * bytes, how it sits against the details, which details show, and any custom text.
 */
using System;
using System.Drawing;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureAppearance
{
    /// <summary>
    /// How a signature looks on the page: PDFSign.Appearance.
    /// </summary>
    public interface IAppearanceInfo
    {
        Image SignatureImage { get; set; }
        byte[] SignatureData { get; set; }
        SignatureImageOptions SignatureImageOption { get; set; }
        bool ShowSignerName { get; set; }
        bool ShowReason { get; set; }
        bool ShowLocation { get; set; }
        string CustomText { get; set; }
    }

    public enum SignatureImageOptions
    {
        ImageOnly,
        ImageBesideDetails,
        ImageBehindDetails
    }
}
