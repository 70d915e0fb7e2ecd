/*
 * Reads a signed PDF held in memory and answers questions about its signature fields: which are
 * blank or signed, whether a signature still matches the bytes it covers, whether the signer's
 * certificate chains to the machine's trusted stores, and what the signature and certificate
 * contain. Every public method creates the shared reader on first use, so calls can come in any
 * order. Most public methods clear the error text, check their arguments, confirm through
 * GetSignedSignatureFieldNames that the field is signed, and then read the field through
 * AcroFields. Failures return null and leave a message in ErrorMessage rather than throwing.
 */
using System;
using System.Text;
using System.Collections.Generic;
using iTextSharp.text.pdf;
using Evrinex.MultiPlatformSDK.Embed.PDFSigner;
using System.Security.Cryptography.X509Certificates;
using System.Runtime.InteropServices;
using Evrinex.MultiPlatformSDK.Embed.PDFSignatureDictionaries;
using System.Globalization;

namespace Evrinex.MultiPlatformSDK.Embed.PDFVerfier
{
    /// <summary>
    /// Holds one document and at most one open reader at a time. Callers should test each result
    /// for null and then read ErrorMessage, because no public method here throws for a bad document
    /// or field name.
    /// </summary>
    public class PDFVerify : IDisposable
    {
        #region CONSTANTS


        /// <summary>
        /// These texts are stored in _errorMessage just before a public method returns null, so
        /// they reach the caller only through ErrorMessage.
        /// </summary>
        private const string ERROR_MSG_BAD_DOC = "Could not load the PDF document. Invalid document may have been provided.";
        private const string ERROR_MSG_UNSIGNED_FIELDS_NOT_FOUND = "Unsigned signature fields not found in the document.";
        private const string ERROR_MSG_SIGNED_FIELDS_NOT_FOUND = "Signed signature fields not found in the document.";
        private const string ERROR_MSG_FIELD_NAME_EMPTY_NULL = "The signature field name provided is null or empty.";
        private const string ERROR_MSG_FIELD_NAME_NOT_FOUND = "The specified signature field does not exist in the document.";
        private const string ERROR_MSG_FIELD_NOT_FOUND_SIGNED = "The specified field name was either not signed or does not exist in the document.";
        private const string ERROR_MSG_CUSTOM_DIC_EMPTY_NULL = "The custom dictionary name provided is null or empty.";
        private const string ERROR_MSG_CUSTOM_DIC_NOT_FOUND = "The specified custom dictionary could not be found. Invalid dictionary name may have been provided.";
        
        /// <summary>
        /// Set by GetRevisionFieldName when no field reports the requested revision.
        /// </summary>
        private const string ERROR_MSG_REV_FIELD_NOT_FOUND = "The signature field name for the specified revision number could not be found. Invalid revision number may have been provided.";
        private const string ERROR_MSG_SIGNER_NAME_FIELD_NOT_FOUND = "The signer name could not be found. Invalid signature field name may have been provided.";

        #region VERIFY SIGNATURE/CERTIFICATE RESULT CONSTANTS

        /// <summary>
        /// VerifySignature picks exactly one of these three texts, from the digest check first and
        /// then from comparing the field's revision with the document's total revisions.
        /// </summary>
        private const string SIG_VERIFY_RESULT_INVALID = "Signature Invalid - The document has been altered or corrupted since the signature was applied.";
        private const string SIG_VERIFY_RESULT_VALID_DOC_NOT_MODIFIED = "Signature Valid - The document has not been modified since the signature was applied.";
        private const string SIG_VERIFY_RESULT_VALID_DOC_MODIFIED = "Signature Valid - The revision of the document that was covered by the signature has not been altered; however there have been subsequent changes to the document.";
        
        /// <summary>
        /// CERT_VERIFY_RESULT_FAILED and SIGN_VERIFY_RESULT_FAILED are prefixes: error texts or
        /// library messages are appended to them, so a result reads like "Certificate verification
        /// failed: " followed by the reason.
        /// </summary>
        private const string CERT_VERIFY_RESULT_PASSED = "Certificate verified successfully against the key store.";
        private const string CERT_VERIFY_RESULT_FAILED = "Certificate verification failed: ";

        private const string SIGN_VERIFY_RESULT_FAILED = "Signature verification failed: ";
        #endregion

        #endregion

        #region PRIVATE VARIABLES
        /// <summary>
        /// The caller's array is kept by reference and only parsed when the first method needs the
        /// reader.
        /// </summary>
        private byte[] _pdfDocument;
        /// <summary>
        /// Public methods other than IsDocumentValid set this to null on entry, so it describes
        /// only the most recent call.
        /// </summary>
        private string _errorMessage;
        /// <summary>
        /// Created lazily by whichever public method runs first and then shared by all of them.
        /// Dispose closes it and sets it back to null.
        /// </summary>
        private PdfReader _pdfReader;
        /// <summary>
        /// Makes Dispose(bool) run its body once; later calls do nothing.
        /// </summary>
        private bool _isDisposed;
        #endregion


        #region Constructor and Destructor
        /// <summary>
        /// Constructor to create PDFVerify instances.
        /// </summary>
        /// <param name="pdfDocument">This is a byte stream (byte[]) containing the contents of the PDF document for verification.</param>
        public PDFVerify(byte[] pdfDocument)
        {
            // No parsing happens here, so a null or malformed array is accepted now and reported
            // as ERROR_MSG_BAD_DOC by the first method that builds the reader.
            _pdfDocument = pdfDocument;
            _pdfReader = null;
        }

        /// <summary>
        /// Destructor of PDFVerify.
        /// </summary>
        ~PDFVerify()
        {
            // The finalizer goes through the public Dispose, which runs Dispose(true) and closes
            // the reader if it is still open.
            Dispose();
        }
        #endregion

        #region PUBLIC PROPERTIES
        /// <summary>
        /// Meaningful after a method has returned null; a successful call leaves it null, except
        /// for IsDocumentValid, which never clears it.
        /// </summary>
        public string ErrorMessage
        {
            get { return _errorMessage; }
        }
        #endregion

        #region PUBLIC METHODS

        /// <summary>
        /// This method tests whether the PDF document (provided when instantiating this class) is valid.
        /// </summary>
        /// <returns></returns>
        public bool IsDocumentValid()
        {
            // Success means only that PdfReader parsed the bytes. Once the reader exists, later
            // calls return true without parsing again.
            try
            {
                if (_pdfReader == null)
                {
                    _pdfReader = new PdfReader(_pdfDocument);
                }

                return true;
            }
            catch
            {
                // _errorMessage is not cleared on the success path, so a message from an earlier
                // call stays visible after a true result.
                _errorMessage = ERROR_MSG_BAD_DOC;
                return false;
            }
        }

        /// <summary>
        /// This method gets all signature field names in the document that are unsigned.
        /// </summary>
        /// <returns></returns>
        public List<string> GetUnsignedSignatureFieldNames()
        {
            // Cleared first so that a message left by a previous call cannot be mistaken for the
            // result of this one.
            _errorMessage = null;

            try
            {
                // The inner try separates a parse failure, reported with the fixed bad-document
                // text, from later library failures, which the outer catch reports with the
                // exception's own message.
                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                AcroFields acroForm = _pdfReader.AcroFields;
                // GetBlankSignatureNames lists signature fields that have no signature value yet.
                // The list is copied into a new List so the caller gets its own collection.
                List<string> fieldNames = new List<string>(acroForm.GetBlankSignatureNames());

                if (fieldNames == null)
                {
                    _errorMessage = ERROR_MSG_UNSIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (fieldNames.Count == 0)
                {
                    _errorMessage = ERROR_MSG_UNSIGNED_FIELDS_NOT_FOUND;
                    return null;
                }

                return fieldNames;
            }
            catch (Exception ex)
            {
                // Any other library failure is reported with its own message text and a null
                // result.
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method gets all signature field names in the document that are signed. 
        /// The existence of a signature indicates a valid unsigned field was used for signing.
        /// </summary>
        /// <returns></returns>
        public List<string> GetSignedSignatureFieldNames()
        {
            // This method is also called from the field-level methods below. It resets
            // _errorMessage, and those callers then overwrite it with their own text when it
            // returns null.
            _errorMessage = null;

            try
            {
                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                AcroFields acroForm = _pdfReader.AcroFields;
                // GetSignatureNames lists the fields that carry a signature value. The other
                // methods use this list as the only test that a field name is valid and signed.
                List<string> names = new List<string>(acroForm.GetSignatureNames());

                if (names == null)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (names.Count == 0)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }

                return names;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method verifies the signature per field name.
        /// </summary>
        /// <param name="fieldName">This is the name of the signature field for signature verification.</param>
        /// <returns></returns>
        public ISignatureVerificationDetails VerifySignature(string fieldName)
        {
            _errorMessage = null;

            try
            {
                // The null-or-empty test runs before trimming, so "   " passes it, trims to "",
                // and then fails the Contains check below. For example, " Sig1 " becomes "Sig1".
                if (String.IsNullOrEmpty(fieldName))
                {
                    _errorMessage = SIGN_VERIFY_RESULT_FAILED + ERROR_MSG_FIELD_NAME_EMPTY_NULL;
                    return null;
                }

                //Remove whitespaces from both sides
                fieldName = fieldName.Trim();

                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                //Get Signature Names
                List<string> signedFieldNames = GetSignedSignatureFieldNames();

                if (signedFieldNames == null)
                {
                    _errorMessage = SIGN_VERIFY_RESULT_FAILED + ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;

                }
                else if (signedFieldNames.Count == 0)
                {
                    _errorMessage = SIGN_VERIFY_RESULT_FAILED + ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (!signedFieldNames.Contains(fieldName))
                {
                    _errorMessage = SIGN_VERIFY_RESULT_FAILED + ERROR_MSG_FIELD_NOT_FOUND_SIGNED;
                    return null;
                }

                AcroFields acroForm = _pdfReader.AcroFields;

                // AcroFields.VerifySignature parses the field's PKCS#7 data, and Verify recomputes
                // the digest over the byte ranges the signature covers and compares it with the
                // signed digest.
                PdfPkcs7 sig = acroForm.VerifySignature(fieldName);
                bool result = sig.Verify();
                // GetRevision gives the document revision that ends with this signature, and
                // TotalRevisions counts all incremental revisions in the file. For example, a
                // field signed at revision 2 in a file with 3 revisions is valid but the document
                // changed afterwards.
                int revision = acroForm.GetRevision(fieldName);
                int totalRevision = acroForm.TotalRevisions;

                SignatureVerificationDetails details = new SignatureVerificationDetails();

                // A failed digest is reported first, whatever the revision numbers are; the
                // revision comparison matters only for a signature that verifies.
                if (result != true)
                {
                    details.SetResult(SignatureVerificationResults.SignatureInvalid);
                    details.SetMessage(SIGN_VERIFY_RESULT_FAILED + SIG_VERIFY_RESULT_INVALID);
                    details.SetRevision(revision);
                    details.SetTotalRevisions(totalRevision);
                    return details;
                }
                else if (revision == totalRevision)
                {
                    details.SetResult(SignatureVerificationResults.SignatureValidDocumentNotChanged);
                    details.SetMessage(SIG_VERIFY_RESULT_VALID_DOC_NOT_MODIFIED);
                    details.SetRevision(revision);
                    details.SetTotalRevisions(totalRevision);
                    return details;
                }
                else
                {
                    details.SetResult(SignatureVerificationResults.SignatureValidDocumentChanged);
                    details.SetMessage(SIG_VERIFY_RESULT_VALID_DOC_MODIFIED);
                    details.SetRevision(revision);
                    details.SetTotalRevisions(totalRevision);
                    return details;
                }
            }
            catch (Exception ex)
            {
                // An exception from the library, such as unparsable signature contents, yields
                // null and its message rather than a SignatureInvalid result.
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method verifies the certificate per field name.
        /// </summary>
        /// <param name="fieldName">This is the name of the signature field for certificate verification.</param>
        /// <returns></returns>
        public ICertificateVerificationDetails VerifyCertificate(string fieldName)
        {
            _errorMessage = null;

            try
            {
                // Arguments are checked first, but the certificate stores below are read before
                // the document is opened, so a bad document is reported only after the stores have
                // been loaded.
                if (String.IsNullOrEmpty(fieldName))
                {
                    _errorMessage = CERT_VERIFY_RESULT_FAILED + ERROR_MSG_FIELD_NAME_EMPTY_NULL;
                    return null;
                }

                //Remove whitespaces from both sides
                fieldName = fieldName.Trim();

                // Trust anchors are rebuilt on every call from the machine-wide Trusted Root and
                // intermediate CA stores, so changes to those stores take effect on the next call.
                X509CertificateCollection trustedAnchors = new X509CertificateCollection();

                //Get Trusted Root Certificates, then CA Certificates, from the machine-wide stores
                foreach (StoreName storeName in new[] { StoreName.Root, StoreName.CertificateAuthority })
                {
                    X509Store machineStore = new X509Store(storeName, StoreLocation.LocalMachine);
                    // Opened read-only and closed right after copying, so nothing is written to
                    // the machine stores.
                    machineStore.Open(OpenFlags.ReadOnly);
                    trustedAnchors.AddRange(machineStore.Certificates);
                    machineStore.Close();
                }

                // PdfPkcs7.VerifyCertificates takes BouncyCastle certificates, so every .NET store
                // certificate is re-parsed from its DER bytes.
                Org.BouncyCastle.X509.X509CertificateParser cp = new Org.BouncyCastle.X509.X509CertificateParser();
                List<Org.BouncyCastle.X509.X509Certificate> anchors = new List<Org.BouncyCastle.X509.X509Certificate>();

                // GetRawCertData returns each certificate's DER encoding, which the BouncyCastle
                // parser reads into the type that VerifyCertificates expects.
                foreach (X509Certificate sslTempCert in trustedAnchors)
                {
                    Org.BouncyCastle.X509.X509Certificate iTextSharpTempCert = cp.ReadCertificate(sslTempCert.GetRawCertData());
                    anchors.Add(iTextSharpTempCert);
                }


                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                //Get Signature Names
                List<string> signedFieldNames = GetSignedSignatureFieldNames();

                if (signedFieldNames == null)
                {
                    _errorMessage = CERT_VERIFY_RESULT_FAILED + ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else
                    if (signedFieldNames.Count == 0)
                    {
                        _errorMessage = CERT_VERIFY_RESULT_FAILED + ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                        return null;
                    }
                    else
                        if (!signedFieldNames.Contains(fieldName))
                        {
                            _errorMessage = CERT_VERIFY_RESULT_FAILED + ERROR_MSG_FIELD_NOT_FOUND_SIGNED;
                            return null;
                        }

                AcroFields acroForm = _pdfReader.AcroFields;

                // SignDate is the signing time recorded in the signature. Passing it to
                // VerifyCertificates checks the chain's validity periods at that moment, not at
                // the current time.
                PdfPkcs7 sig = acroForm.VerifySignature(fieldName);
                DateTime d = sig.SignDate;
                Org.BouncyCastle.X509.X509Certificate[] certificates = sig.Certificates;
                // VerifyCertificates returns null when the chain is accepted against the anchors.
                // Otherwise it returns an array whose first item is the certificate that failed
                // and whose second is a reason string. The null third argument supplies no
                // revocation lists.
                object[] certResult = PdfPkcs7.VerifyCertificates(certificates, anchors, null, d);
                CertificateVerificationDetails certificateVerificationDetails = new CertificateVerificationDetails();
                if (certResult == null)
                {
                    certificateVerificationDetails.SetResult(CertificateVerificationResults.VerificationPassed);
                    certificateVerificationDetails.SetMessage(CERT_VERIFY_RESULT_PASSED);
                    return certificateVerificationDetails;
                }
                else
                {
                    Org.BouncyCastle.X509.X509Certificate x509Certificate = (Org.BouncyCastle.X509.X509Certificate)certResult[0];

                    certificateVerificationDetails.SetResult(CertificateVerificationResults.VerificationFailed);

                    // The library text is tidied: "KeyStore" becomes "key store", and a period is
                    // appended and then doubled periods are collapsed. So "Certificate has
                    // expired" ends with one period, and text already ending in "." does not end
                    // up with "..".
                    string certMessage = certResult[1].ToString().Replace("KeyStore", "key store");
                    certMessage += ".";
                    certMessage = certMessage.Replace("..", ".");

                    certificateVerificationDetails.SetMessage(CERT_VERIFY_RESULT_FAILED + certMessage);
                    return certificateVerificationDetails;
                }
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method gets the captured signature information from the signature in the document for the given field name.
        /// </summary>
        /// <param name="fieldName">This is the name of the signature field to return.</param>
        /// <returns>Returns SignatureInfo object if signature information is present else null.</returns>
        public ISignatureInfo GetSignatureInfo(string fieldName)
        {
            // Unlike the verify methods, this one reports failures without a prefix.
            _errorMessage = null;

            try
            {
                if (String.IsNullOrEmpty(fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NAME_EMPTY_NULL;
                    return null;
                }
                //Remove leading & trailing white spaces
                fieldName = fieldName.Trim();

                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                //Get Signature Names
                List<string> signedFieldNames = GetSignedSignatureFieldNames();

                if (signedFieldNames == null)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (signedFieldNames.Count == 0)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (!signedFieldNames.Contains(fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NOT_FOUND_SIGNED;
                    return null;
                }

                AcroFields acroForm = _pdfReader.AcroFields;

                // GetSignatureDictionary returns the signature value dictionary of the field,
                // which holds entries such as /Filter, /M, /Reason and /Contents.
                PdfDictionary signatureDictionary = acroForm.GetSignatureDictionary(fieldName);
                // GetDetailsFromSignature copies the entries it finds. A missing optional entry
                // just leaves that property unset.
                SignatureInfo signatureInfo = GetDetailsFromSignature(signatureDictionary);

                return signatureInfo;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method gets the captured certificate information from the signature in the document for the given field name.
        /// </summary>
        /// <param name="fieldName">This is the name of the signature field.</param>
        /// <returns>Returns CertificateDetails object if certificate information is present else null.</returns>
        public ICertificateDetails GetCertificateDetails(string fieldName)
        {
            _errorMessage = null;

            try
            {
                if (String.IsNullOrEmpty(fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NAME_EMPTY_NULL;
                    return null;
                }
                //Remove leading & trailing white spaces
                fieldName = fieldName.Trim();

                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                //Get Signature Names
                List<string> signedFieldNames = GetSignedSignatureFieldNames();

                if (signedFieldNames == null)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (signedFieldNames.Count == 0)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (!signedFieldNames.Contains(fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NOT_FOUND_SIGNED;
                    return null;
                }

                AcroFields acroForm = _pdfReader.AcroFields;

                PdfDictionary signatureDictionary = acroForm.GetSignatureDictionary(fieldName);
                // /Contents holds the PKCS#7 signature blob. The cast throws if the entry is not a
                // string, and the outer catch then reports the exception message.
                PdfString fs = (PdfString)signatureDictionary.Get(PdfName.Contents);

                // GetOriginalBytes gives the string's bytes as stored in the file, which PdfPkcs7
                // parses to find the signing certificate.
                byte[] bytes = fs.GetOriginalBytes();
                PdfPkcs7 p = new PdfPkcs7(bytes);
                // The BouncyCastle certificate is converted to an X509Certificate2 through its DER
                // encoding so that the .NET properties used in GetDetailsFromCertificate are
                // available.
                X509Certificate2 x509Certificate2 = new X509Certificate2(p.SigningCertificate.GetEncoded());

                CertificateDetails details = GetDetailsFromCertificate(x509Certificate2);

                return details;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method gets a custom signatue dictionary from the signature for the specified field name.
        /// </summary>
        /// <param name="fieldName">This is the name of the signature field.</param>
        /// <param name="dictionaryName">This is the name of the custom dictionary to return.<para />Note: Please add a slash before the name like, /SiteClientTransactionID.</param>
        /// <returns></returns>
        public PDFSignDictionary GetCustomDictionary(string fieldName, string dictionaryName)
        {
            _errorMessage = null;

            try
            {
                if (String.IsNullOrEmpty(fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NAME_EMPTY_NULL;
                    return null;
                }
                //Remove leading & trailing white spaces
                fieldName = fieldName.Trim();

                // Both names are checked before trimming, so a name made only of spaces passes
                // this test and then matches nothing.
                if (String.IsNullOrEmpty(dictionaryName))
                {
                    _errorMessage = ERROR_MSG_CUSTOM_DIC_EMPTY_NULL;
                    return null;
                }
                //Remove leading & trailing white spaces
                dictionaryName = dictionaryName.Trim();

                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }
                //Get Signature Names
                List<string> signedFieldNames = GetSignedSignatureFieldNames();

                if (signedFieldNames == null)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (signedFieldNames.Count == 0)
                {
                    _errorMessage = ERROR_MSG_SIGNED_FIELDS_NOT_FOUND;
                    return null;
                }
                else if (!signedFieldNames.Contains(fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NOT_FOUND_SIGNED;
                    return null;
                }

                AcroFields acroForm = _pdfReader.AcroFields;

                PdfDictionary signatureDictionary = acroForm.GetSignatureDictionary(fieldName);
                // The trimmed dictionaryName becomes the key in the signature dictionary.
                // GetAsDict returns null when the key is absent or its value is not a dictionary,
                // and both cases get the not-found message.
                PdfDictionary customDictionary = signatureDictionary.GetAsDict(new PdfName(dictionaryName));

                if (customDictionary == null)
                {
                    _errorMessage = ERROR_MSG_CUSTOM_DIC_NOT_FOUND;
                    return null;
                }

                // The wrapper keeps a reference to the library dictionary read from the signature.
                PDFSignDictionary customSignatureDictionary = new PDFSignDictionary();
                customSignatureDictionary.SetCustomDictionary(customDictionary);

                return customSignatureDictionary;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method gets the signature field name for the specified revision number.
        /// </summary>
        /// <param name="revisionNo"></param>
        /// <returns></returns>
        public string GetRevisionFieldName(int revisionNo)
        {
            // The revision number is not range-checked; any value that no field reports ends in
            // the not-found message.
            _errorMessage = null;

            try
            {
                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                AcroFields acroForm = _pdfReader.AcroFields;
                int revision = 0;
                string fieldName = null;

                // Every form field is visited, not only signed ones, and the first field in
                // enumeration order whose revision equals revisionNo is returned.
                foreach (KeyValuePair<string, AcroFields.Item> kvp in acroForm.Fields)
                {
                    revision = 0;
                    revision = acroForm.GetRevision(kvp.Key.ToString());

                    if (revision == revisionNo)
                    {
                        fieldName = kvp.Key.ToString();
                        break;
                    }
                }

                // fieldName stays null when the loop finds no match, which yields
                // ERROR_MSG_REV_FIELD_NOT_FOUND.
                if (String.IsNullOrEmpty(fieldName))
                {
                    _errorMessage = ERROR_MSG_REV_FIELD_NOT_FOUND;
                    return null;
                }
                else
                {
                    return fieldName;
                }
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// This method gets the Signer Name for the signature field name provided.
        /// </summary>
        /// <param name="fieldName"></param>
        /// <returns></returns>
        public string GetSignerName(string fieldName)
        {
            _errorMessage = null;

            try
            {
                if (String.IsNullOrEmpty(fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NAME_EMPTY_NULL;
                    return null;
                }
                //Remove leading & trailing white spaces
                fieldName = fieldName.Trim();

                try
                {
                    if (_pdfReader == null)
                    {
                        _pdfReader = new PdfReader(_pdfDocument);
                    }
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return null;
                }

                // Unlike the other field methods, this one skips the signed-name list and relies
                // on GetSignatureDictionary returning null for an unknown or unsigned field.
                AcroFields acroForm = _pdfReader.AcroFields;

                PdfDictionary signatureDictionary = acroForm.GetSignatureDictionary(fieldName);

                if (signatureDictionary == null)
                {
                    _errorMessage = ERROR_MSG_SIGNER_NAME_FIELD_NOT_FOUND;
                    return null;
                }

                // /Name is the signer name written into the signature dictionary. An absent entry
                // is reported with the same message as an unknown field.
                PdfString nm = (PdfString)signatureDictionary.Get(PdfName.Name);

                if (nm == null)
                {
                    _errorMessage = ERROR_MSG_SIGNER_NAME_FIELD_NOT_FOUND;
                    return null;
                }

                System.Object nmValue = (System.Object)nm;

                // ToString on the PdfString gives its text, and at most one leading slash is
                // removed.
                string signerName = PDFVerify.RemoveForwardSlash(nmValue.ToString());

                return signerName;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                return null;
            }
        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// This is a protected virtual method to dispose the resources properly.
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {

            //Check to see if Dispose has already been called.
            if (!this._isDisposed)
            {
                // Only the disposing path touches the reader; _isDisposed is set either way. A
                // later public call still finds _pdfReader null and builds a new reader from
                // _pdfDocument, because nothing checks _isDisposed.
                if (disposing)
                {
                    //Dispose managed resources
                    if (_pdfReader != null)
                    {
                        // Setting the field to null after Close means no method reuses a closed
                        // reader.
                        _pdfReader.Close();
                        _pdfReader = null;
                    }
                }

                // Indicate that the instance has been disposed.
                _isDisposed = true;
            }
        }

        /// <summary>
        /// This method disposes all curently open resources in this class.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            // The object is now cleaned up, so the finalizer is skipped and Dispose(true) does not
            // run again from finalization.
            GC.SuppressFinalize(this);
        }

        #endregion

        #region STATIC METHODS

        /// <summary>
        /// This method returns a SignatureInfo object that may be present for the given signed field.
        /// </summary>
        /// <param name="signatureDictionary">This is the verified PdfDictionary object for the signed field. It is usually got using GetSignatureDictionary method.</param>
        /// <returns>Returns SignatureInfo object if information is present else null.</returns>
        internal static SignatureInfo GetDetailsFromSignature(PdfDictionary signatureDictionary)
        {
            // Each entry is read with an explicit cast, so an entry of an unexpected PDF type
            // throws here and reaches the calling method's catch.
            SignatureInfo signatureInfo = new SignatureInfo();

            //FILTER
            System.String filter = null;
            // A PdfName's text starts with a slash, which is stripped. For example, a /SubFilter
            // of /adbe.pkcs7.detached is stored as "adbe.pkcs7.detached".
            PdfName fltr = (PdfName)signatureDictionary.Get(PdfName.Filter);
            if (fltr != null)
            {
                System.Object fltrValue = (System.Object)fltr;
                filter = PDFVerify.RemoveForwardSlash(fltrValue.ToString());
                signatureInfo.SetFilter(filter);
            }

            //SUB FILTER
            filter = null;
            PdfName sfltr = (PdfName)signatureDictionary.Get(PdfName.Subfilter);
            if (sfltr != null)
            {
                System.Object sfltrValue = (System.Object)sfltr;
                filter = PDFVerify.RemoveForwardSlash(sfltrValue.ToString());
                signatureInfo.SetSubFilter(filter);
            }

            //TYPE
            filter = null;
            // /Type usually names the signature dictionary's type and is stored without its slash.
            PdfName type = (PdfName)signatureDictionary.Get(PdfName.TYPE);
            if (type != null)
            {
                System.Object typeValue = (System.Object)type;
                filter = PDFVerify.RemoveForwardSlash(typeValue.ToString());
                signatureInfo.SetFieldType(filter);
            }

            //NAME
            filter = null;
            PdfString nm = (PdfString)signatureDictionary.Get(PdfName.Name);
            if (nm != null)
            {
                System.Object nmValue = (System.Object)nm;
                filter = PDFVerify.RemoveForwardSlash(nmValue.ToString());
                signatureInfo.SignerName = filter;
            }

            //SIGN DATE & TIME
            filter = null;
            // /M holds a PDF date string such as "D:20090126151614-05'00'", and PdfDate.Decode
            // turns it into a DateTime.
            PdfString m = (PdfString)signatureDictionary.Get(PdfName.M);
            if (m != null)
            {
                System.Object mValue = (System.Object)m;
                filter = mValue.ToString();

                //Fix for culture issue -> "The DateTime represented by the string is not supported 
                //in calendar System.Globalization.GregorianCalendar" error is got for some cultures
                CultureInfo.CurrentCulture.ClearCachedData();

                // The culture data is cleared just before each decode.
                DateTime signDateTime = PdfDate.Decode(filter);
                signatureInfo.SetSignDateTime(signDateTime);
            }

            //REASON
            filter = null;
            PdfString reason = (PdfString)signatureDictionary.Get(PdfName.Reason);
            if (reason != null)
            {
                System.Object reasonValue = (System.Object)reason;
                filter = PDFVerify.RemoveForwardSlash(reasonValue.ToString());
                signatureInfo.Reason = filter;
            }

            //LOCATION
            filter = null;
            PdfString loc = (PdfString)signatureDictionary.Get(PdfName.Location);
            if (loc != null)
            {
                System.Object locValue = (System.Object)loc;
                filter = PDFVerify.RemoveForwardSlash(locValue.ToString());
                signatureInfo.Location = filter;
            }

            //CONTENTS
            PdfString contents = (PdfString)signatureDictionary.Get(PdfName.Contents);
            if (contents != null)
            {
                // Each decoded byte is written as two uppercase hex digits, so bytes 0x30 0x82
                // become "3082". Hex text never contains a slash, so RemoveForwardSlash leaves it
                // unchanged.
                byte[] contentBytes = contents.GetBytes();

                String temp2 = String.Empty;

                for (int i = 0; i < contentBytes.Length; i++)
                {
                    temp2 += contentBytes[i].ToString("X2");
                }

                signatureInfo.SetContents(PDFVerify.RemoveForwardSlash(temp2.ToString()));
            }

            //PKCS #7
            byte[] bytContent = contents.GetOriginalBytes();
            // The PKCS#7 data is stored from GetOriginalBytes, the bytes as they appear in the
            // file, while the hex text above comes from GetBytes.
            signatureInfo.SetPKCS7(bytContent);

            return signatureInfo;
        }

        /// <summary>
        /// This method returns a CertificateDetails object for the given certificate.
        /// </summary>
        /// <param name="cert">This is the X509Certificate2 object from which to get the CertificateDetails.</param>
        /// <returns>Returns the CertificateDetails object.</returns>
        private CertificateDetails GetDetailsFromCertificate(X509Certificate2 cert)
        {
            // Copies the fields a viewer would show from the .NET certificate into a
            // CertificateDetails object; nothing is validated here.
            CertificateDetails certificateDetails = new CertificateDetails();

            certificateDetails.SetIssuedTo(cert.Subject);
            certificateDetails.SetIssuer(cert.Issuer);
            certificateDetails.SetThumbprint(cert.Thumbprint);
            certificateDetails.SetSerialNumber(cert.SerialNumber);
            certificateDetails.SetVersionNumber(cert.Version);
            certificateDetails.SetBeginDate(cert.NotBefore);
            certificateDetails.SetEndDate(cert.NotAfter);
            certificateDetails.SetPublicKey(cert.GetPublicKeyString());
            // This gives text such as "RSA (2048 bits)": the key algorithm's friendly name
            // followed by the key size.
            certificateDetails.SetPublicKeyAlgorithm(cert.PublicKey.Oid.FriendlyName + " (" + cert.PublicKey.Key.KeySize.ToString() + " bits)");
            // This gives text such as "sha256RSA (1.2.840.113549.1.1.11)": the friendly name
            // followed by the dotted OID.
            certificateDetails.SetSignatureAlgorithm(cert.SignatureAlgorithm.FriendlyName + " (" + cert.SignatureAlgorithm.Value + ")");
            certificateDetails.SetRawCertificateData(cert.GetRawCertData());

            return certificateDetails;
        }

        /// <summary>
        /// This method gets the signed date as DateTime from the given string input.
        /// </summary>
        /// <param name="date">Is in the form of D:20090126151614-05'00'</param>
        /// <returns></returns>
        private static DateTime GetSignedDate(String date)
        {
            // Fields are read at fixed offsets after the "D:" prefix. "D:20090126151614-05'00'"
            // gives 2009-01-26 15:16:14. The time-zone suffix is ignored, and a short or
            // non-numeric string returns DateTime.MinValue.
            try
            {
                Int32 year = Convert.ToInt32(date.Substring(2, 4));
                Int32 month = Convert.ToInt32(date.Substring(6, 2));
                Int32 day = Convert.ToInt32(date.Substring(8, 2));
                Int32 hour = Convert.ToInt32(date.Substring(10, 2));
                Int32 min = Convert.ToInt32(date.Substring(12, 2));
                Int32 sec = Convert.ToInt32(date.Substring(14, 2));

                DateTime signedDate = new DateTime(year, month, day, hour, min, sec);
                return signedDate;
            }
            catch
            {
                return DateTime.MinValue;
            }
        }

        /// <summary>
        /// This method removes a forward slash if found in the input.
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        protected static string RemoveForwardSlash(string input)
        {
            // Only one leading slash is removed, so "//x" becomes "/x" and "x/y" is unchanged. A
            // null input makes StartsWith throw, and the catch returns the input, so null comes
            // back as null.
            string result = string.Empty;
            string forwardSlash = "/";

            try
            {
                if (input.StartsWith(forwardSlash))
                {
                    result = input.Substring(1);
                }
                else
                {
                    result = input;
                }

                return result;
            }
            catch
            {
                return input;
            }
        }

        #endregion
    }
}
