using System;
using System.Linq;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner
{
    /// <summary>
    /// The StoreInfo class implements the IStoreInfo interface and is used to securely transport a PKCS#12 certificate file from a PDF document to the signing mechanism.
    /// It relies on the IStoreInfo interface to inspect the StoreType property within an IStoreInfo instance to confirm the store type is of StoreTypes.PFX type.
    /// </summary>
    internal class StoreInfo : IStoreInfo
    {
        /// <summary>
        /// New instances report the PFX store type until it is set to another value.
        /// </summary>
        private StoreTypes _store = StoreTypes.PFX;     // Default to PFX (PKCS#12) format
        /// <summary>
        /// The bytes are kept by reference; this class neither copies nor clears them.
        /// </summary>
        private Byte[] _pfxData;                        // Stores the binary certificate data
        /// <summary>
        /// Kept as a plain string for as long as the instance lives.
        /// </summary>
        private string _password;                       // Stores the private key password

        /// <inheritdoc/>
        public StoreTypes StoreType 
        { 
            get => _store; 
            set => _store = value; 
        }

        /// <inheritdoc/>
        public Byte[] PFXData 
        { 
            get => _pfxData; 
            set => _pfxData = value; 
        }

        /// <inheritdoc/>
        public string Password 
        { 
            get => _password; 
            set => _password = value; 
        }
    }
}
