namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureFields
{
    /// <summary>
    /// Where PDFSignField.Add places a field, measured from the page's top-left.
    /// </summary>
    public interface ISignatureFieldMetadata
    {
        float StartingX { get; set; }
        float StartingY { get; set; }
        float Width { get; set; }
        float Height { get; set; }
    }
}
