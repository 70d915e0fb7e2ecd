using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Org.BouncyCastle.X509;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Crypto;
using Evrinex.MultiPlatformSDK.Embed.PDFVerfier;
using Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureAppearance;
using Evrinex.MultiPlatformSDK.Embed.PDFSignatureDictionaries;
using System.Diagnostics;
using System.Reflection;
using System.Globalization;
using System.Management;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner 
{
    /// <summary>
    /// To setup the signature dictionary entries
    /// </summary>
    public class PDFSign
    {
        #region Error Messages
        /// <summary>
        /// These messages reach callers as text in ErrorMessage: they are either assigned directly
        /// or thrown and then caught and stored by the public methods.
        /// </summary>
        private const string ERROR_MSG_BAD_CERT = "Could not read and load the certificate into the store. Invalid information was provided.";
        private const string ERROR_MSG_EXPIRED_CERT = "The specified certificate is invalid. Expired certificate may have been provided.";
        private const string ERROR_MSG_BAD_DOC = "Could not load the PDF document. Invalid document may have been provided.";
        private const string ERROR_MSG_BAD_DIC = "Could not load the signature dictionary for the specified field name.";
        private const string ERROR_MSG_BAD_FIELD_NAME = "The name that identifies the signature field was not provided.";
        private const string ERROR_MSG_BAD_FIELD_NAME2 = "The name that identifies the signature field was not found in the document.";
        private const string ERROR_MSG_BAD_FIELD_NAME3 = "The specified signature field has already been signed.";
        private const string ERROR_MSG_EMPTY_NULL_DIC = "The specified dictionary could not be added. A null or empty dictionary was provided.";
        private const string ERROR_MSG_NO_ITEMS_DIC = "The specified dictionary could not be added. The dictionary item should contain at least one name/value pair.";
        private const string ERROR_MSG_DUPLICATE_DIC = "The dictionary could not be added. A dictionary with the specified name already exists.";
        private const string ERROR_MSG_EMPTY_NAME_DIC = "The dictionary could not be added. The dictionary name was not specified.";
        private const string ERROR_MSG_CUSTOM_DIC_ADD = "An error occured while adding the custom dictionary to the signature dictionary.";
        private const string ERROR_MSG_CUSTOM_DIC_DEL = "The custom dictionary could not be removed. Dictionary with the specified name does not exist.";
        private const string ERROR_MSG_BYTE_RANGE_READ = "An error occured while trying to read the byte range of the signature.";
        private const string ERROR_MSG_BAD_SIG = "Signing failed. Invalid external signature provided.";
        #endregion

        #region private_variables
        /// <summary>
        /// The PDF document that is to be singed
        /// </summary>
        private byte[] _pdfDocument;
        /// <summary>
        /// The content hash (SHA1)
        /// </summary>
        private byte[] _contentHash;
        /// <summary>
        /// The signature action
        /// </summary>
        private SignatureActions _signatureAction;
        /// <summary>
        /// The signature appearance info
        /// </summary>
        private AppearanceInfo _appearanceInfo;
        /// <summary>
        /// The store info
        /// </summary>
        private StoreInfo _storeInfo;
        /// <summary>
        /// The certificate Info
        /// </summary>
        private CertificateInfo _certificateInfo;
        /// <summary>
        /// The signature info
        /// </summary>
        private SignatureInfo _signatureInfo;
        /// <summary>
        /// The contianer for error messages
        /// </summary>
        private string _errorMessage;
        /// <summary>
        /// The collection of custom dictionaries
        /// </summary>
        private List<PDFSignDictionary> _customDictionaries;
        #endregion
        /// <summary>
        /// Intializes a new instance of the <see cref="PDFSign"/> class.
        /// </summary>
        /// <param name="pdfDocument">The document that is to be signed</param>
        public PDFSign(byte[] pdfDocument)
        {
            // Only the document reference is kept; the settings objects start empty and are
            // reached through the Appearance, Store, Certificate and Signature properties, so
            // callers configure them between construction and Sign, PreSign or PostSign. PostSign
            // writes into this same array.
            _pdfDocument = pdfDocument;
            _appearanceInfo = new AppearanceInfo();
            _storeInfo = new StoreInfo();
            _certificateInfo = new CertificateInfo();
            _signatureInfo = new SignatureInfo();
            _customDictionaries = new List<PDFSignDictionary>();
        }
        #region properties
        /// <summary>
        /// Gets or sets the signature action.
        /// </summary>
        /// <value>The signature action.</value>
        public SignatureActions SignatureAction
        {
            // When set to Initial, Sign and PreSign force the image-only appearance whenever a
            // signature image is present.
            get { return _signatureAction; }
            set { _signatureAction = value; }
        }
        /// <summary>
        /// Gets the appearance info.
        /// </summary>
        /// <value>The appearance info.</value>
        public IAppearanceInfo Appearance
        {
            // Returns the live object created in the constructor, so changes made through the
            // interface are exactly what Sign and PreSign read.
            get { return _appearanceInfo; }
        }
        /// <summary>
        /// Gets the certificate info.
        /// </summary>
        /// <value>The certificate info.</value>
        public IStoreInfo Store
        {
            get { return _storeInfo; }
        }
        /// <summary>
        /// Gets the certificate.
        /// </summary>
        /// <value>The certificate.</value>
        public ICertificateInfo Certificate
        {
            get { return _certificateInfo; }
        }
        /// <summary>
        /// Gets the signature info.
        /// </summary>
        /// <value>The signature info.</value>
        public ISignatureInfo Signature
        {
            get { return _signatureInfo; }
        }

        /// <summary>
        /// Gets the content hash.
        /// </summary>
        /// <value>The content hash.</value>
        public byte[] ContentHash
        {
            // Null until PreSign succeeds; it then holds the 20-byte SHA-1 digest of every
            // document byte outside the Contents slot.
            get { return _contentHash; }
        }

        /// <summary>
        /// Gets the error message.
        /// </summary>
        /// <value>The error message.</value>
        public string ErrorMessage
        {
            // Reset to null at the start of each public operation, so it describes only the most
            // recent call.
            get { return _errorMessage; }
        }
        #endregion

        /// <summary>
        /// Adds the custom dictionary.
        /// </summary>
        /// <param name="customDictionary">The custom dictionary.</param>
        /// <returns></returns>
        public bool AddCustomDictionary(PDFSignDictionary customDictionary)
        {
            _errorMessage = null;
            bool isAdded = false;
            try
            {
                if (customDictionary == null)
                {
                    throw new ArgumentException(ERROR_MSG_EMPTY_NULL_DIC);
                }
                if (string.IsNullOrEmpty(customDictionary.Name))
                {
                    throw new ArgumentException(ERROR_MSG_EMPTY_NAME_DIC);
                }
                // A dictionary without name/value items, or whose PdfDictionary form is null, is
                // refused, so only dictionaries that will actually be written into the signature
                // dictionary are stored.
                if (customDictionary.GetItems().Count == 0 || customDictionary.GetCustomDictionary() == null)
                {
                    throw new ArgumentException(ERROR_MSG_NO_ITEMS_DIC);
                }
                // Names must be unique by exact, case-sensitive comparison: adding "Info" when
                // "Info" exists fails, while "info" is accepted. The plain Exception thrown here
                // lands in the second catch, which records its message the same way.
                foreach (PDFSignDictionary dictionary in _customDictionaries)
                {
                    if (dictionary.Name.Equals(customDictionary.Name, StringComparison.InvariantCulture))
                    {
                        throw new Exception(ERROR_MSG_DUPLICATE_DIC);
                    }
                }
                // Stored dictionaries are copied into the signature dictionary during the next
                // Sign or PreSign, in the order they were added.
                _customDictionaries.Add(customDictionary);
                isAdded = true;
            }
            catch (ArgumentException argEx)
            {
                _errorMessage = argEx.Message;
                isAdded = false;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                isAdded = false;
            }
            return isAdded;
        }
        /// <summary>
        /// Removes the custom dictionary.
        /// </summary>
        /// <param name="dictionaryName">Name of the dictionary.</param>
        /// <returns></returns>
        public bool RemoveCustomDictionary(string dictionaryName)
        {
            _errorMessage = null;
            try
            {
                // Surrounding spaces are trimmed before lookup, so " Info " removes "Info"; a name
                // made only of spaces trims to empty and is rejected below.
                if (!string.IsNullOrEmpty(dictionaryName))
                {
                    dictionaryName = dictionaryName.Trim();
                }
                if (string.IsNullOrEmpty(dictionaryName))
                {
                    throw new ArgumentException(ERROR_MSG_EMPTY_NAME_DIC);
                }
                int count = 0;
                bool isRemoved = false;
                // count tracks the index of the current element so that RemoveAt drops the first
                // match.
                foreach (PDFSignDictionary dictionary in _customDictionaries)
                {
                    if (dictionary.Name.Equals(dictionaryName, StringComparison.InvariantCulture))
                    {
                        _customDictionaries.RemoveAt(count);
                        isRemoved = true;
                        // Leaving the loop right after RemoveAt matters: continuing a foreach over
                        // a list that has just changed throws InvalidOperationException.
                        break;
                    }
                    count++;
                }
                if (!isRemoved)
                {
                    throw new ArgumentException(ERROR_MSG_CUSTOM_DIC_DEL);
                }
                return true;
            }
            catch (ArgumentException argEx) 
            {
                _errorMessage = argEx.Message;
                return false;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return false;
            }
        }
        #region PDFSigner
        /// <summary>
        /// Signs using the specified field name.
        /// </summary>
        /// <param name="fieldName">Name of the field.</param>
        /// <returns></returns>
        public byte[] Sign(string fieldName)
        {
            _errorMessage = null;
            PdfReader pdfReader = null;
            PdfStamper pdfStamper = null;
            // The streams, reader and stamper are declared outside the try so the finally block
            // can close whichever of them were opened.
            MemoryStream memOUT = null;
            MemoryStream stream = null;

            try
            {

                // The name is trimmed here, but a null or empty name is only rejected later, after
                // the certificate and document have been loaded.
                if (!string.IsNullOrEmpty(fieldName))
                {
                    fieldName = fieldName.Trim();
                }

                Pkcs12Store store = null;
                try
                {
                    // Store.PFXData and Store.Password must be set beforehand; a wrong password, a
                    // null value or malformed PKCS#12 content all end here with the
                    // bad-certificate message.
                    stream = new MemoryStream(Store.PFXData);
                    store = new Pkcs12StoreBuilder().Build();
                    store.Load(stream, Store.Password.ToCharArray());
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_CERT;
                    return null;
                }

                string alias = null;
                // Picks the first alias that holds a private key entry; that alias's key,
                // certificate and chain are used for the rest of the signing.
                foreach (object a in store.Aliases)
                {
                    alias = ((string)a);
                    if (store.IsKeyEntry(alias))
                    {
                        break;
                    }
                }

                AsymmetricKeyParameter pk = store.GetKey(alias).Key;

                // Signing stops if the signer certificate is outside its validity period when
                // checked against the current clock.
                if (!store.GetCertificate(alias).Certificate.IsValidNow)
                {
                    _errorMessage = ERROR_MSG_EXPIRED_CERT;
                    return null;
                }

                // The BouncyCastle entries are unwrapped into plain certificates because SetCrypto
                // and PdfPkcs7 take an X509Certificate array; chain[0] is the certificate whose CN
                // may become the signer name.
                X509CertificateEntry[] ce = store.GetCertificateChain(alias);
                X509Certificate[] chain = new X509Certificate[ce.Length];
                for (int k = 0; k < ce.Length; ++k)
                {
                    chain[k] = ce[k].Certificate;
                }
                try
                {
                    pdfReader = new PdfReader(_pdfDocument);
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }
                memOUT = new MemoryStream();
                // The last argument opens the document in append mode, so the signature is written
                // as an incremental update after the original bytes and earlier signatures keep
                // covering what they signed; '\0' keeps the existing PDF version.
                pdfStamper = PdfStamper.CreateSignature(pdfReader, memOUT, '\0', null, true);
                PdfSignatureAppearance pdfSignatureAppearance = pdfStamper.SignatureAppearance;
                DateTime signDT = DateTime.MinValue;
                bool flag = false;
                string dt = "";
                // The reserved value lets a caller supply the signing time: it is split on '~'
                // into seconds since the Unix epoch and the text shown after "Date:". For "60~X",
                // num is 60 and the file time is 600000000 + 116444736000000000 ticks, one minute
                // after the Unix epoch, converted to local time; the appearance then shows X.
                if (!string.IsNullOrEmpty(_signatureInfo.GetReserved()))
                {
                    // Zero, non-numeric text, a missing part after '~' (the index access throws)
                    // or an out-of-range file time all leave flag false, so the current time is
                    // used instead.
                    try
                    {
                        var tmpD = "";
                        var tmpArr = _signatureInfo.GetReserved().Split('~');
                        tmpD = tmpArr[0];
                        dt = tmpArr[1];
                        long num = 0;
                        flag = long.TryParse(tmpD, out num);
                        if (num == 0)
                        {
                            flag = false;
                        }
                        else
                        {
                            long fileTimeUtc = 10000000 * num + 116444736000000000L;
                            signDT = DateTime.FromFileTime(fileTimeUtc);
                            flag = true;
                        }
                    }
                    catch
                    {
                        flag = false;
                    }
                }
                if (!flag)
                {
                    // ClearCachedData refreshes cached culture and time-zone information so that
                    // DateTime.Now reflects the current system settings rather than values cached
                    // earlier in the process.
                    System.Globalization.CultureInfo.CurrentCulture.ClearCachedData();
                    signDT = DateTime.Now;
                }
                // The same signDT feeds the appearance's SignDate here and the /M entry below, so
                // both agree.
                pdfSignatureAppearance.SignDate = signDT;
                pdfSignatureAppearance.SetCrypto(pk, chain, null, PdfSignatureAppearance.WincerSigned);
                // Reason and Location reach the appearance only when non-empty; the signature
                // dictionary entries further down are written in every case.
                if (!string.IsNullOrEmpty(_signatureInfo.Reason))
                {
                    pdfSignatureAppearance.Reason = _signatureInfo.Reason;
                }
                if (!string.IsNullOrEmpty(_signatureInfo.Location))
                {
                    pdfSignatureAppearance.Location = _signatureInfo.Location;
                }
                pdfSignatureAppearance.Acro6Layers = true;
                if (string.IsNullOrEmpty(fieldName))
                {
                    throw new Exception(ERROR_MSG_BAD_FIELD_NAME);
                }
                // GetSignatureNames lists only fields that already carry a signature, so an
                // existing blank field passes and a signed one is refused; SetVisibleSignature
                // then places the signature in that named field.
                AcroFields form = pdfReader.AcroFields;
                List<string> names = form.GetSignatureNames().ToList();
                if (names.Contains(fieldName))
                {
                    throw new Exception(ERROR_MSG_BAD_FIELD_NAME3);
                }
                pdfSignatureAppearance.SetVisibleSignature(fieldName);
                StringBuilder str = new StringBuilder();
                string signerName = string.Empty;
                // Without an explicit signer name, the CN of the signer certificate is used, and
                // the chosen name is written back to SignatureInfo further down.
                if (string.IsNullOrEmpty(_signatureInfo.SignerName))
                {
                    signerName = PdfPkcs7.GetSubjectFields(chain[0]).GetField("CN");
                }
                else
                {
                    signerName = _signatureInfo.SignerName;
                }

                // CustomText replaces the whole generated text. Otherwise, with ShowSignerName and
                // ShowReason on, the text reads "Digitally signed by <name>\nDate: <time>\nReason:
                // <reason>"; the Date line is always present and starts with a newline even when
                // the name is hidden.
                if (!string.IsNullOrEmpty(_appearanceInfo.CustomText))
                {
                    str.Append(_appearanceInfo.CustomText);
                }
                else
                {
                    if (_appearanceInfo.ShowSignerName)
                    {
                        str.Append("Digitally signed by ");
                        str.Append(signerName);
                    }
                    str.Append("\nDate: ");
                    // With a caller-supplied time, the caller's display text is shown as given;
                    // otherwise SignDate is formatted with the invariant culture, and K adds the
                    // local offset such as +02:00.
                    if (flag)
                    {
                        str.Append(dt);
                    }
                    else
                    {
                        str.Append(pdfSignatureAppearance.SignDate.ToString("yyyy.MM.dd HH:mm:ss K", CultureInfo.InvariantCulture));
                    }
                    if (_appearanceInfo.ShowReason)
                    {
                        str.Append("\nReason: ");
                        str.Append(_signatureInfo.Reason);
                    }
                    if (_appearanceInfo.ShowLocation)
                    {
                        str.Append("\nLocation: ");
                        str.Append(_signatureInfo.Location);
                    }


                }
                // Initial forces the image-only option and stores it back into the appearance
                // settings, so it stays in effect for later calls on this instance.
                if (_appearanceInfo.SignatureImage != null)
                {
                    if (_signatureAction == SignatureActions.Initial)
                    {
                        _appearanceInfo.SignatureImageOption = SignatureImageOptions.ImageOnly;
                    }
                    MemoryStream png = new MemoryStream(); // iTextSharp.LGPLv2.Core reads images from encoded bytes
                    _appearanceInfo.SignatureImage.Save(png, System.Drawing.Imaging.ImageFormat.Png);
                    iTextSharp.text.Image img = iTextSharp.text.Image.GetInstance(png.ToArray());
                    // ImageScale -1 in every branch fits the image into the field while keeping
                    // its proportions. Options not listed fall through the default label to the
                    // beside-details layout.
                    switch (_appearanceInfo.SignatureImageOption)
                    {
                        case SignatureImageOptions.ImageOnly:
                            pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.Description; // iTextSharp.LGPLv2.Core has no Graphic render: the image alone, no text
                            pdfSignatureAppearance.Layer2Text = "";
                            pdfSignatureAppearance.Image = img;
                            pdfSignatureAppearance.ImageScale = -1;
                            break;
                        case SignatureImageOptions.ImageBesideDetails:
                        default:
                            // The image is drawn as a separate signature graphic next to the text.
                            pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.GraphicAndDescription;
                            pdfSignatureAppearance.RunDirection = PdfWriter.RUN_DIRECTION_LTR;
                            pdfSignatureAppearance.Layer2Text = str.ToString();
                            pdfSignatureAppearance.SignatureGraphic = img;
                            pdfSignatureAppearance.ImageScale = -1;
                            break;
                        case SignatureImageOptions.ImageBehindDetails:
                            // Here the image is the background behind the text instead of a
                            // separate graphic.
                            pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.Description;
                            pdfSignatureAppearance.RunDirection = PdfWriter.RUN_DIRECTION_LTR;
                            pdfSignatureAppearance.Layer2Text = str.ToString();
                            pdfSignatureAppearance.Image = img;
                            pdfSignatureAppearance.ImageScale = -1;
                            break;
                    }
                }
                else
                {
                    // Without an image, only the composed text is rendered.
                    pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.Description;
                    pdfSignatureAppearance.RunDirection = PdfWriter.RUN_DIRECTION_LTR;
                    pdfSignatureAppearance.Layer2Text = str.ToString();
                }
                // Adobe.PPKLite with adbe.pkcs7.detached means Contents will hold a detached
                // PKCS#7 over the byte ranges; each entry is mirrored into SignatureInfo so
                // callers can read what was written.
                PdfSignature dic = new PdfSignature(PdfName.AdobePpklite, PdfName.AdbePkcs7Detached);
                _signatureInfo.SetFilter("Adobe.PPKLite");
                _signatureInfo.SetSubFilter("adbe.pkcs7.detached");
                dic.Put(PdfName.Ft, PdfName.Sig);
                _signatureInfo.SetFieldType("Sig");
                dic.Put(PdfName.Name, new PdfString(signerName));
                _signatureInfo.SignerName = signerName;
                dic.Put(PdfName.M, new PdfDate(signDT));
                _signatureInfo.SetSignDateTime(signDT);
                dic.Put(PdfName.Reason, new PdfString(_signatureInfo.Reason));
                dic.Put(PdfName.Location, new PdfString(_signatureInfo.Location));
                // Build information is added before the custom dictionaries, so a custom
                // dictionary named like an existing key, such as Prop_Build, replaces that entry.
                AddPropBuildDictionary(ref dic);
                AddCustomDictionaries(ref dic);
                pdfSignatureAppearance.CryptoDictionary = dic;

                // The PFX size is taken as the byte budget for the PKCS#7, and the Contents slot
                // is reserved as hex plus the two angle brackets: a 3000-byte PFX reserves 3000 *
                // 2 + 2 = 6002 bytes.
                int contentEstimated = _storeInfo.PFXData.Length;
                var exc = new System.util.NullValueDictionary<PdfName, int>();
                exc.Add(PdfName.Contents, (contentEstimated * 2) + 2);
                // PreClose writes the document with that gap left open and fixes the ByteRange,
                // after which RangeStream yields every byte except the Contents slot.
                pdfSignatureAppearance.PreClose(exc);

                Stream s = pdfSignatureAppearance.RangeStream;
                MemoryStream ss = new MemoryStream();
                int read = 0;
                byte[] buff = new byte[8192];
                // The covered bytes are copied in 8 KB chunks until Read returns 0.
                while ((read = s.Read(buff, 0, 8192)) > 0)
                {
                    ss.Write(buff, 0, read);
                }
                byte[] bb = ss.ToArray();
                ss.Close();

                byte[] encodedSig = null;
                // PdfPkcs7 hashes the bytes with SHA-256 and signs them with the private key;
                // false selects the plain detached form that matches adbe.pkcs7.detached.
                PdfPkcs7 sgn = new PdfPkcs7(pk, chain, null, "SHA256", false);
                sgn.Update(bb, 0, bb.Length);
                encodedSig = sgn.GetEncodedPkcs7();

                // The encoding is copied into a zero-filled array of exactly the budget size, so
                // its hex fills the slot: 3000 bytes become 6000 hex digits inside the brackets,
                // with any unused tail left as zeros. An encoding longer than the budget makes
                // Array.Copy throw, which ends in ErrorMessage.
                byte[] paddedSig = new byte[contentEstimated];
                System.Array.Copy(encodedSig, 0, paddedSig, 0, encodedSig.Length);
                // SignatureInfo receives the same padded bytes as uppercase hex.
                var hexString = string.Empty;
                for (var i = 0; i < paddedSig.Length; i++)
                {
                    hexString += paddedSig[i].ToString("X2");
                }

                PdfDictionary dic2 = new PdfDictionary();
                dic2.Put(PdfName.Contents, new PdfString(paddedSig).SetHexWriting(true));
                _signatureInfo.SetContents(hexString);
                
                // Close fills the Contents slot and finishes the incremental update in memOUT,
                // which has to happen before memOUT is read.
                pdfSignatureAppearance.Close(dic2);
                byte[] signedDocument = memOUT.ToArray();

                // The unpadded PKCS#7 is stored separately from the padded hex.
                _signatureInfo.SetPKCS7(encodedSig);
                return signedDocument;
                
            }
            catch (Exception ex)
            {
                // Any later failure, including the field-name checks, comes back as null with the
                // exception message.
                _errorMessage = ex.Message;
                return null;
            }
            finally
            {
                // Resources are closed whether or not signing succeeded; the returned array was
                // already copied out of memOUT before this block runs.
                if (stream != null)
                {
                    stream.Close();
                }
                if (pdfStamper != null)
                {
                    pdfStamper.Close();
                }
                if (memOUT != null)
                {
                    memOUT.Close();
                }
                if (pdfReader != null)
                {
                    pdfReader.Close();
                }
            }
        }
        /// <summary>
        /// Pres the sign.
        /// </summary>
        /// <param name="fieldName">Name of the field.</param>
        /// <returns></returns>
        public byte[] PreSign(string fieldName)
        {
            _errorMessage = null;
            PdfReader pdfReader = null;
            PdfStamper pdfStamper = null;
            MemoryStream memOUT = null;
            byte[] presignedDocument = null;
            try
            {
                if (!string.IsNullOrEmpty(fieldName))
                {
                    fieldName = fieldName.Trim();
                }
                X509Certificate[] chain = null;
                System.Security.Cryptography.X509Certificates.X509Certificate certOut;
                X509CertificateParser certParser;
                try
                {
                    // Only a certificate is needed here: CertificateData is read through the .NET
                    // X509Certificate class and reparsed with BouncyCastle. It must be valid now,
                    // and the chain holds just this one certificate.
                    certOut = new System.Security.Cryptography.X509Certificates.X509Certificate(_certificateInfo.CertificateData);
                    certParser = new X509CertificateParser();

                    if (!certParser.ReadCertificate(certOut.GetRawCertData()).IsValidNow)
                    {
                        _errorMessage = ERROR_MSG_EXPIRED_CERT;
                        return null;
                    }
                    chain = new X509Certificate[] { certParser.ReadCertificate(certOut.GetRawCertData()) };
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_CERT;
                    return null;
                }

                try
                {
                    pdfReader = new PdfReader(_pdfDocument);
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }
                memOUT = new MemoryStream();
                // As in Sign, the document is opened for an incremental update and the field is
                // prepared the same way, but the time is always the current time and no private
                // key is passed.
                pdfStamper = PdfStamper.CreateSignature(pdfReader, memOUT, '\0', null, true);
                PdfSignatureAppearance pdfSignatureAppearance = pdfStamper.SignatureAppearance;
                // Cached culture and time-zone data are refreshed before the clock is read, as in
                // Sign.
                System.Globalization.CultureInfo.CurrentCulture.ClearCachedData();
                DateTime signDT = DateTime.Now;
                pdfSignatureAppearance.SignDate = signDT;
                pdfSignatureAppearance.SetCrypto(null, chain, null, PdfSignatureAppearance.WincerSigned);
                if (!string.IsNullOrEmpty(_signatureInfo.Reason))
                {
                    pdfSignatureAppearance.Reason = _signatureInfo.Reason;
                }
                if (!string.IsNullOrEmpty(_signatureInfo.Location))
                {
                    pdfSignatureAppearance.Location = _signatureInfo.Location;
                }
                pdfSignatureAppearance.Acro6Layers = true;
                if (string.IsNullOrEmpty(fieldName))
                {
                    throw new Exception(ERROR_MSG_BAD_FIELD_NAME);
                }
                AcroFields form = pdfReader.AcroFields;
                List<string> names = form.GetSignatureNames().ToList();
                if (names.Contains(fieldName))
                {
                    throw new Exception(ERROR_MSG_BAD_FIELD_NAME3);
                }
                pdfSignatureAppearance.SetVisibleSignature(fieldName);
                StringBuilder str = new StringBuilder();
                string signerName = string.Empty;
                if (string.IsNullOrEmpty(_signatureInfo.SignerName))
                {
                    signerName = PdfPkcs7.GetSubjectFields(chain[0]).GetField("CN");
                }
                else
                {
                    signerName = _signatureInfo.SignerName;
                }

                // The appearance text is built as in Sign, except that the Date line always uses
                // SignDate.
                if (!string.IsNullOrEmpty(_appearanceInfo.CustomText))
                {
                    str.Append(_appearanceInfo.CustomText);
                }
                else
                {
                    if (_appearanceInfo.ShowSignerName)
                    {
                        str.Append("Digitally signed by ");
                        str.Append(signerName);
                    }
                    str.Append("\nDate: ");
                    str.Append(pdfSignatureAppearance.SignDate.ToString("yyyy.MM.dd HH:mm:ss K", CultureInfo.InvariantCulture));
                    if (_appearanceInfo.ShowReason)
                    {
                        str.Append("\nReason: ");
                        str.Append(_signatureInfo.Reason);
                    }
                    if (_appearanceInfo.ShowLocation)
                    {
                        str.Append("\nLocation: ");
                        str.Append(_signatureInfo.Location);
                    }


                }
                // Image handling matches Sign, including Initial forcing the image-only layout.
                if (_appearanceInfo.SignatureImage != null)
                {
                    if (_signatureAction == SignatureActions.Initial)
                    {
                        _appearanceInfo.SignatureImageOption = SignatureImageOptions.ImageOnly;
                    }
                    MemoryStream png = new MemoryStream(); // iTextSharp.LGPLv2.Core reads images from encoded bytes
                    _appearanceInfo.SignatureImage.Save(png, System.Drawing.Imaging.ImageFormat.Png);
                    iTextSharp.text.Image img = iTextSharp.text.Image.GetInstance(png.ToArray());
                    switch (_appearanceInfo.SignatureImageOption)
                    {
                        case SignatureImageOptions.ImageOnly:
                            pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.Description; // iTextSharp.LGPLv2.Core has no Graphic render: the image alone, no text
                            pdfSignatureAppearance.Layer2Text = "";
                            pdfSignatureAppearance.Image = img;
                            pdfSignatureAppearance.ImageScale = -1;
                            break;
                        case SignatureImageOptions.ImageBesideDetails:
                        default:
                            pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.GraphicAndDescription;
                            pdfSignatureAppearance.RunDirection = PdfWriter.RUN_DIRECTION_LTR;
                            pdfSignatureAppearance.Layer2Text = str.ToString();
                            pdfSignatureAppearance.SignatureGraphic = img;
                            pdfSignatureAppearance.ImageScale = -1;
                            break;
                        case SignatureImageOptions.ImageBehindDetails:
                            pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.Description;
                            pdfSignatureAppearance.RunDirection = PdfWriter.RUN_DIRECTION_LTR;
                            pdfSignatureAppearance.Layer2Text = str.ToString();
                            pdfSignatureAppearance.Image = img;
                            pdfSignatureAppearance.ImageScale = -1;
                            break;
                    }
                }
                else
                {
                    pdfSignatureAppearance.Render = PdfSignatureAppearance.SignatureRender.Description;
                    pdfSignatureAppearance.RunDirection = PdfWriter.RUN_DIRECTION_LTR;
                    pdfSignatureAppearance.Layer2Text = str.ToString();
                }
                // The signature dictionary entries are fixed now, exactly as Sign writes them;
                // PostSign later changes only the Contents bytes.
                PdfSignature dic = new PdfSignature(PdfName.AdobePpklite, PdfName.AdbePkcs7Detached);
                _signatureInfo.SetFilter("Adobe.PPKLite");
                _signatureInfo.SetSubFilter("adbe.pkcs7.detached");
                dic.Put(PdfName.Ft, PdfName.Sig);
                _signatureInfo.SetFieldType("Sig");
                dic.Put(PdfName.Name, new PdfString(signerName));
                _signatureInfo.SignerName = signerName;
                dic.Put(PdfName.M, new PdfDate(signDT));
                _signatureInfo.SetSignDateTime(signDT);
                dic.Put(PdfName.Reason, new PdfString(_signatureInfo.Reason));
                dic.Put(PdfName.Location, new PdfString(_signatureInfo.Location));
                AddPropBuildDictionary(ref dic);
                AddCustomDictionaries(ref dic);
                pdfSignatureAppearance.CryptoDictionary = dic;

                // A fixed 4000-byte budget is reserved, taking 4000 * 2 + 2 = 8002 bytes in the
                // file, so the PKCS#7 that PostSign writes must fit in 8000 hex digits.
                int contentEstimated = 4000;
                var exc = new System.util.NullValueDictionary<PdfName, int>();
                exc.Add(PdfName.Contents, (contentEstimated * 2) + 2);
                pdfSignatureAppearance.PreClose(exc);

                //.*.*.*.*.*.*.*.*.*.*.*.*. FOR PRESIGN and POSTSIGN *.*.*.*.*.*.*.*.*.*.*.*.*.*.*.*.*.*.*
                PdfDictionary dic2 = new PdfDictionary();
                // The covered byte ranges are read as in Sign, but instead of being signed they
                // are hashed with SHA-1 and kept in ContentHash.
                Stream s = pdfSignatureAppearance.RangeStream;
                MemoryStream ss = new MemoryStream();
                int read = 0;
                byte[] buff = new byte[8192];
                while ((read = s.Read(buff, 0, 8192)) > 0)
                {
                    ss.Write(buff, 0, read);
                }
                byte[] bb = ss.ToArray();
                byte[] hash = System.Security.Cryptography.SHA1.Create().ComputeHash(bb);
                _contentHash = hash;
                ss.Close();

                // Contents is closed with 4000 zero bytes, written as 8000 '0' hex digits, as a
                // placeholder that PostSign overwrites in place; SignatureInfo receives that hex
                // string.
                byte[] paddedSig = new byte[contentEstimated];
                var hexString = string.Empty;
                for (var i = 0; i < paddedSig.Length; i++)
                {
                    hexString += paddedSig[i].ToString("X2");
                }
                dic2.Put(PdfName.Contents, new PdfString(paddedSig).SetHexWriting(true));
                _signatureInfo.SetContents(hexString);
                
                // The returned document is complete, but its Contents holds no signature yet; its
                // ByteRange already fixes where PostSign must write.
                pdfSignatureAppearance.Close(dic2);
                presignedDocument = memOUT.ToArray();
            }
            catch (Exception ex)
            {
                // Failures return null; the field checks throw ordinary exceptions that end here.
                _errorMessage = ex.Message.ToString();
                return null;
            }
            finally
            {
                if (pdfStamper != null)
                {
                    pdfStamper.Close();
                }
                if (memOUT != null)
                {
                    memOUT.Close();
                }
                if (pdfReader != null)
                {
                    pdfReader.Close();
                }
            }
            // Null is returned whenever setup failed, and the placeholder document otherwise.
            return presignedDocument;

        }
        /// <summary>
        /// Posts the sign.
        /// </summary>
        /// <param name="hash">The hash.</param>
        /// <param name="signature"></param>
        /// <param name="fieldName">Name of the field.</param>
        /// <returns></returns>
        public byte[] PostSign(byte[] hash, byte[] signature, string fieldName)
        {
            _errorMessage = null;
            PdfReader postSignedReader = null;
            MemoryStream postSignedOUT = null;
            byte[] postSignedDocument = null;
            try
            {
                if (!string.IsNullOrEmpty(fieldName))
                {
                    fieldName = fieldName.Trim();
                }
                X509Certificate[] chain = null;
                System.Security.Cryptography.X509Certificates.X509Certificate certOut;
                X509CertificateParser certParser;
                try
                {
                    // The same certificate used for PreSign is expected, read and checked for
                    // current validity the same way.
                    certOut = new System.Security.Cryptography.X509Certificates.X509Certificate(_certificateInfo.CertificateData);
                    certParser = new X509CertificateParser();
                    if (!certParser.ReadCertificate(certOut.GetRawCertData()).IsValidNow)
                    {
                        _errorMessage = ERROR_MSG_EXPIRED_CERT;
                        return null;
                    }
                    chain = new X509Certificate[] { certParser.ReadCertificate(certOut.GetRawCertData()) };
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_CERT;
                    return null;
                }
                // signature is the externally produced signature value; without it nothing is
                // written.
                if (signature == null)
                {
                    _errorMessage = ERROR_MSG_BAD_SIG;
                    return null;
                }
                // The PKCS#7 is assembled without a private key, with SHA1 as the digest name and
                // RSA as the encryption name, and the signature value is supplied through
                // SetExternalDigest.
                PdfPkcs7 sgn = new PdfPkcs7(null, chain, null, "SHA1", true);
                sgn.SetExternalDigest(signature, null, "RSA");
                // The ByteRange is read from the constructor's document, so that document must
                // already contain the field as PreSign prepared it; a parse failure returns null,
                // and the message set there is rethrown.
                List<PdfObject> byteRange = GetByteRange(_pdfDocument, fieldName);
                if (byteRange == null)
                {
                    throw new Exception(_errorMessage);
                }
                // ByteRange is [start1 length1 start2 length2]; length1 is the offset where the
                // Contents string opens with '<', so writing at length1 + 1 starts at the first
                // hex digit. For ByteRange [0 1200 9202 500], writing begins at offset 1201.
                long postSignReserved = Convert.ToInt64(byteRange[1].ToString());
                byte[] final = null;
                byte[] ext = sgn.GetEncodedPkcs7();
                var hexString = "";
                // The PKCS#7 bytes become lowercase ASCII hex, two characters per byte; a
                // 1500-byte encoding writes 3000 characters and leaves the rest of the 8000 zeros
                // as padding. If the encoding were null, final stays null and the write below
                // throws, ending in ErrorMessage.
                if (ext != null)
                {
                    for (int i = 0; i < ext.Length; i++)
                    {
                        hexString += string.Format("{0:X2}", ext[i]);
                    }

                    final = System.Text.Encoding.ASCII.GetBytes(hexString.ToLower());
                }
                // The MemoryStream writes into the constructor's array itself, so the overwrite
                // also changes that array, and ToArray then returns a copy. The stream cannot
                // grow, so the hex must end inside the document.
                postSignedOUT = new MemoryStream(_pdfDocument, true);
                BinaryWriter binaryWriter = new BinaryWriter(postSignedOUT, System.Text.Encoding.ASCII);
                binaryWriter.BaseStream.Seek(postSignReserved + 1, SeekOrigin.Begin);
                binaryWriter.Write(final);
                binaryWriter.Close();
                postSignedDocument = postSignedOUT.ToArray();
                try
                {
                    // The result is parsed again so the field's signature dictionary can be read
                    // back from the written bytes.
                    postSignedReader = new PdfReader(postSignedDocument);
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }
                AcroFields fields = postSignedReader.AcroFields;
                PdfDictionary dictionary = fields.GetSignatureDictionary(fieldName);
                if (dictionary == null)
                {
                    _errorMessage = ERROR_MSG_BAD_DIC;
                    return null;
                }
                // SignatureInfo is replaced by the details PDFVerify reads from the written
                // signature, so settings made on the previous object are no longer held.
                _signatureInfo = PDFVerify.GetDetailsFromSignature(dictionary);
            }
            catch (Exception ex)
            {
                // This catch keeps postSignedDocument, so a failure after the write still returns
                // the written bytes with ErrorMessage set; callers should check both.
                _errorMessage = ex.Message;
            }
            finally
            {
                if (postSignedOUT != null)
                {
                    postSignedOUT.Close();
                }
                if (postSignedReader != null)
                {
                    postSignedReader.Close();
                }
            }
            return postSignedDocument;
        }

        /// <summary>
        /// Adds the custom dictionaries.
        /// </summary>
        /// <param name="dictionary">The dictionary.</param>
        private void AddCustomDictionaries(ref PdfSignature dictionary)
        {
            string dictionaryName = null;
            PdfDictionary dictionaryValue = null;
            try
            {
                // Each stored dictionary becomes an entry keyed by its name, and any whose
                // dictionary form is now null is skipped. Put replaces a key of the same name that
                // is already in the signature dictionary.
                foreach (PDFSignDictionary customDictionary in _customDictionaries)
                {
                    dictionaryName = null;
                    dictionaryName = customDictionary.Name;
                    dictionaryValue = null;
                    dictionaryValue = customDictionary.GetCustomDictionary();
                    if (dictionaryValue != null)
                    {
                        dictionary.Put(new PdfName(dictionaryName), dictionaryValue);
                    }
                }
            }
            catch
            {
                // Any failure is reported with a single generic message, which Sign or PreSign
                // then records in ErrorMessage.
                throw new Exception(ERROR_MSG_CUSTOM_DIC_ADD);
            }
        }

        /// <summary>
        /// Adds the prop build dictionary.
        /// </summary>
        /// <param name="dictionary">The dictionary.</param>
        private void AddPropBuildDictionary(ref PdfSignature dictionary)
        {
            // These defaults stay when a lookup fails; PreRelease is always false, and the numbers
            // start at 0.
            string appName = string.Empty;
            string signedDate = string.Empty;
            string versionNumber = string.Empty;
            int numberVersion = 0;
            int minimumOPVersion = 0;
            bool preRelease = false;
            string osName = string.Empty;
            PdfDictionary propBuild = null;
            try 
            {
                object objPlatform;
                // The OS caption comes from WMI; if the query fails or returns nothing, osName
                // stays empty and the dictionary is still built.
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem");
                objPlatform = searcher.Get().OfType<ManagementObject>().Select(x => x.GetPropertyValue("Caption")).First();
                if (objPlatform == null)
                {//Changing the null value with an empty string
                    osName = string.Empty;
                }
                else
                {
                    osName = objPlatform.ToString();
                }
            }
            catch 
            {
            }
            
            try
            {
                // Version data comes from the executing assembly's file: its last write time in
                // UTC is formatted as Date, FileVersion becomes REx and FileDescription becomes
                // both Name entries. If this step fails, no Prop_Build entry is added at all.
                string filename = Assembly.GetExecutingAssembly().Location;
                FileInfo TheFile = new FileInfo(filename);
                signedDate = TheFile.LastWriteTimeUtc.ToString("MMM dd yyyy HH:mm:ss", CultureInfo.InvariantCulture);
                FileVersionInfo myFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(filename);
                versionNumber = myFileVersionInfo.FileVersion;
                appName = myFileVersionInfo.FileDescription;
                int versionMask = 0;
                int versionTemp = myFileVersionInfo.FileMajorPart;
                int subVersion = myFileVersionInfo.FileMinorPart;
                // R packs major and minor into one number as (major << 16) + minor; version 2.5
                // gives 2 * 65536 + 5 = 131077.
                versionMask = versionTemp;
                versionMask = versionMask << 16;
                versionMask = versionMask + subVersion;
                numberVersion = versionMask;
                minimumOPVersion = 2;
            }
            catch
            {
                return;
            }
            try 
            {
                
                // Prop_Build holds an App dictionary (Name, OS, R, REx, PreRelease) and a Filter
                // dictionary (Date, Name, R, V of 2); errors here are swallowed and leave the
                // signature dictionary without it.
                propBuild = new PdfDictionary();
                PdfDictionary app = new PdfDictionary();
                app.Put(PdfName.Name, new PdfName(appName));
                app.Put(new PdfName("OS"), new PdfString(osName));
                app.Put(PdfName.R, new PdfNumber(numberVersion));
                app.Put(new PdfName("REx"), new PdfString(versionNumber));
                app.Put(new PdfName("PreRelease"), new PdfBoolean(preRelease));
                propBuild.Put(new PdfName("App"), app);
                PdfDictionary filter = new PdfDictionary();
                filter.Put(new PdfName("Date"), new PdfString(signedDate));
                filter.Put(PdfName.Name, new PdfName(appName));
                filter.Put(PdfName.R, new PdfNumber(numberVersion));
                filter.Put(PdfName.V, new PdfNumber(minimumOPVersion));
                propBuild.Put(PdfName.Filter, filter);
                dictionary.Put(new PdfName("Prop_Build"), propBuild);
            }
            catch
            {

            }
        }

        #region ExtractSigFromPDF
        /// <summary>
        /// Gets the byte range.
        /// </summary>
        /// <param name="pdfDocument">The signed PDF document.</param>
        /// <param name="fieldName">The field name.</param>
        /// <returns></returns>
        private List<PdfObject> GetByteRange(byte[] pdfDocument, string fieldName)
        {
            // Clearing ErrorMessage means that after a null return it holds only the bad-document
            // message, which PostSign rethrows.
            _errorMessage = null;
            PdfReader reader = null;
            
            try
            {
                try
                {
                    // The constructor's document is parsed, the same bytes PostSign later
                    // overwrites.
                    reader = new PdfReader(_pdfDocument);
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }
                AcroFields fields = reader.AcroFields;
                IDictionary<string, AcroFields.Item> fieldCollection = fields.Fields;
                // A null fieldName makes ContainsKey throw ArgumentNullException, which the
                // ArgumentException catch rethrows with its own message; an unknown name throws
                // here.
                if (!fieldCollection.ContainsKey(fieldName))
                {
                    throw new Exception(ERROR_MSG_BAD_FIELD_NAME2);
                }
                PdfDictionary dictionary = fields.GetSignatureDictionary(fieldName);
                // ByteRange holds four numbers, the start and length of the bytes before and after
                // Contents; its PdfObjects are returned as a list so PostSign can read the first
                // length.
                PdfArray array = (PdfArray)dictionary.Get(PdfName.Byterange);
                return array.ArrayList.ToList();
            }
            catch (ArgumentException exc)
            { 
                throw new Exception(exc.Message);
            }
            catch
            {
                // Every other failure, including the unknown-field exception above and a field
                // without a signature dictionary, surfaces as the generic byte-range message.
                throw new Exception(ERROR_MSG_BYTE_RANGE_READ);
            }
            finally
            {
                // The reader is closed on every path, including the early null return.
                if (reader != null)
                {
                    reader.Close();
                }
            }
        }
        
        #endregion
        #endregion
    }
}
