// PDFSignField.cs names this namespace; none of its types is used.
namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner.Services
{
}
