using iTextSharp.text;
using iTextSharp.text.pdf;
using System;
using System.IO;
using System.Linq;
using Evrinex.MultiPlatformSDK.Embed.PDFSigner.Services;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSigner.SignatureFields
{
    /// <summary>
    /// Represents a PDF signature field that can be added to or deleted from a PDF document.
    /// This class provides methods to manage signature fields, validate their placement,
    /// and ensure proper document manipulation.
    /// </summary>
    public class PDFSignField
    {
        #region Declarations

        /// <summary>
        /// Add and Delete place one of these messages in ErrorMessage and return false rather than
        /// throwing; any other exception's own message is passed through.
        /// </summary>
        private const string ERROR_MSG_BAD_DOC = "Could not load the PDF document. Invalid document may have been provided.";                                                            // Error message indicating the PDF document could not be loaded or is invalid.
        private const string ERROR_MSG_BAD_PARAMS1 = "Signature field location, size parameter(s) required for adding a signature field are invalid.";                                    // Error message indicating that the signature field location or size parameters are invalid.
        private const string ERROR_MSG_BAD_PARAMS2 = "Signature field location, size parameter(s) required for adding a signature field are larger than the page coordinates.";              // Error message indicating that the signature field dimensions exceed the boundaries of the PDF page.
        private const string ERROR_MSG_BLANK_FIELDS_NOT_FOUND = "The specified document does not contain unsigned signature fields to delete.";                                             // Error message indicating that no unsigned signature fields were found in the document.
        private const string ERROR_MSG_BAD_FIELD_NAME_ADD = "Could not add the signature field. The specified signature field name already exists in the document.";                       // Error message stating that a signature field with the specified name already exists.
        private const string ERROR_MSG_FIELD_NAME_NULL_EMPTY_ADD = "Could not add the signature field. The signature field name specified is null or empty.";                             // Error message indicating that the provided signature field name is null or empty.
        private const string ERROR_MSG_BAD_FIELD_NAME_DELETE = "Could not delete the signature field. The field name either does not exist or has already been signed.";                     // Error message indicating that the specified signature field does not exist or has already been signed.
        private const string ERROR_MSG_SIGNED_DOC_DELETE = "Could not delete the signature field. The document specified has already been signed.";                                       // Error message indicating that the signature field cannot be deleted because the document has already been signed.
        private const string ERROR_MSG_FIELD_NAME_NULL_EMPTY_DELETE = "Could not delete the signature field. The signature field name specified is null or empty.";                       // Error message indicating that the provided signature field name is null or empty.
        private const string ERROR_MSG_BAD_PAGE_NUMBER = "The document does not contain the specified page number.";                                                                       // Error message indicating that the document does not contain the specified page number.

        /// <summary>
        /// Replaced by the stamped output after a successful Add or Delete, so several calls on one
        /// instance build on each other's results.
        /// </summary>
        private byte[] _pdfdocument;                 // Byte array representing the PDF document
        private string _fieldName;                   // Name of the signature field
        private int _pageNumber;                     // Page number where the signature field is located
        /// <summary>
        /// Created in the constructor and exposed only through FieldMetadata, so callers set the
        /// geometry on this object in place and never swap it out.
        /// </summary>
        private SignatureFieldMetadata _fieldMetadata; // Metadata for the signature field (size, position)
        private string _errorMessage;                // Error message if the operation fails

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="PDFSignField"/> class.
        /// </summary>
        /// <param name="pdfDocument">A byte array of the PDF document to be processed or signed.</param>
        public PDFSignField(Byte[] pdfDocument)
        {
            _pdfdocument = pdfDocument;
            _fieldMetadata = new SignatureFieldMetadata();
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the name of the field that will be added. This string should be unique for each document that will be signed. 
        /// </summary>
        public string FieldName
        {
            get { return _fieldName; }
            set { _fieldName = value; } 
        }

        /// <summary>
        /// Gets or sets the page number where the field will be added. The page number should exist in the PDF document otherwise an error is returned.
        /// </summary>
        public int PageNumber
        {
            get { return _pageNumber;  }
            set {  _pageNumber = value; }
        }

        /// <summary>
        /// Gets or sets the metadata (position and size) of the field that will be added.
        /// The positional parameters should be in the range of the PDF page size otherwise an error occurs.
        /// For instance, if the PDF page width is 100 the sum of field width and starting_x must be less than or equal to 100. If the PDF page height is 100 the sum of field height and starting_y must be less than or equal to 100 etc.
        /// </summary>
        public ISignatureFieldMetadata FieldMetadata { get { return _fieldMetadata; } }

        /// <summary>
        /// Gets the error message that describes why an operation failed. This property returns null if the operation succeeds.
        /// </summary>
        public string ErrorMessage
        {
            get { return _errorMessage;  }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Adds a signature field to the PDF document. If the addition operation is successful, the document held by the PDFSignField instance is replaced by one containing the signature field. This can be retrieved by calling GetDocument</summary>
        /// <returns>True if the operation is successful or false if unsuccessful.</returns>
        public bool Add()
        {
            // Cleared first so a message from an earlier call is not kept after a later success.
            _errorMessage = null;
            Byte[] pdfSignedDocument = null;
            PdfReader reader = null;
            PdfStamper pdfStamper = null;

            try
            {
                //trim field name
                if (!string.IsNullOrEmpty(_fieldName))
                {
                    // The trimmed name is written back to the field, so FieldName returns the
                    // trimmed form after the call.
                    _fieldName = _fieldName.Trim();
                }

                float startingX = _fieldMetadata.StartingX;
                float startingY = _fieldMetadata.StartingY;
                float width = _fieldMetadata.Width;
                float height = _fieldMetadata.Height;

                float ending_X = startingX + width;
                float ending_Y = startingY + height;

                float pageHeight = 0;
                float pageWidth = 0;

                PdfFormField pdfFormField = null;

                // A document that fails to parse is reported as a bad document and not as the
                // parse exception's message.
                try
                {
                    //load the PDF document
                    reader = new PdfReader(_pdfdocument);
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return false;
                }

                // Checked after trimming, so a name of only spaces becomes empty and is rejected
                // here.
                if (string.IsNullOrEmpty(_fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NAME_NULL_EMPTY_ADD;
                    return false;
                }

                //check for a duplicate field name
                bool isDuplicate = false;
                // Both this check and PageExists parse the document again from _pdfdocument with
                // their own readers.
                isDuplicate = IsDuplicateFieldName(_pdfdocument, _fieldName);

                if (isDuplicate)
                {
                    _errorMessage = ERROR_MSG_BAD_FIELD_NAME_ADD;
                    return false;
                }

                //check if specified page number exists within the PDF document
                bool pageExists = false;
                pageExists = PageExists(_pdfdocument, _pageNumber );

                if (!pageExists)
                {
                    _errorMessage = ERROR_MSG_BAD_PAGE_NUMBER;
                    return false;
                }

                // Height and width are taken as edge differences, so a page box not anchored at
                // the origin still gives its true size.
                Rectangle pageSize = reader.GetPageSize(_pageNumber);
                pageHeight = pageSize.Top - pageSize.Bottom;
                pageWidth = pageSize.Right - pageSize.Left;

                //check if field size and location are within the page dimensions, otherwise exit function
                if (startingX < 0 || startingY < 0 || height <= 0 || width <= 0)
                {
                    _errorMessage = ERROR_MSG_BAD_PARAMS1;
                    return false;
                }

                // Example: on a 612 by 792 page, StartingX 500 with width 150 ends at 650 and is
                // rejected; width 112 ends at exactly 612 and is accepted.
                if ((startingX > pageWidth) || (startingY > pageHeight) || (startingX + width > pageWidth) || (startingY + height > pageHeight))
                {
                    _errorMessage = ERROR_MSG_BAD_PARAMS2;
                    return false;
                }
                                
                //create a memory stream to write the  stamped document to
                using (MemoryStream memStreamDoc = new MemoryStream())
                {
                    // The final true opens the stamper in append mode, so the field is added as an
                    // incremental update and earlier content bytes are kept.
                    pdfStamper = new PdfStamper(reader, memStreamDoc, '\0', true);
                
                    pdfFormField = PdfFormField.CreateSignature(pdfStamper.Writer);
                    // PDF user space grows upward from the bottom, so the Y values are measured
                    // down from the page box's top and the X values from its left edge. Example:
                    // page height 792, StartingY 100, height 50 gives top 692 and bottom 642.
                    Rectangle signRect = new Rectangle(pageSize.Left + startingX, pageSize.Top - startingY, pageSize.Left + ending_X, pageSize.Top - ending_Y);

                    pdfFormField.FieldName = _fieldName;
                    pdfFormField.SetWidget(signRect, PdfAnnotation.HighlightInvert);
                    pdfFormField.Flags = PdfAnnotation.FLAGS_PRINT;
                    // A font size of 0 in the default appearance string lets the viewer scale the
                    // text automatically.
                    pdfFormField.Put(PdfName.Da, new PdfString("/Helv 0 Tf 0 g"));
                    pdfFormField.Page = _pageNumber;

                    // The normal appearance only strokes the outline of the box, so the empty
                    // field is visible as a rectangle.
                    var appearance = PdfAppearance.CreateAppearance(pdfStamper.Writer, signRect.Width, signRect.Height);
                    appearance.Rectangle(0.1f, 0.1f, signRect.Width, signRect.Height);
                    appearance.Stroke();
                    pdfFormField.SetAppearance(PdfAnnotation.AppearanceNormal, appearance);
                    
                    pdfStamper.AddAnnotation(pdfFormField, _pageNumber);
                    // Must be closed before ToArray; the stamped output is completed only on
                    // Close.
                    pdfStamper.Close();

                    // _pdfdocument is replaced only here, after the stamp has worked; any earlier
                    // return leaves the old bytes in place.
                    pdfSignedDocument = memStreamDoc.ToArray();

                    //replace the existing document with the new document that has the embedded signature field
                    _pdfdocument = pdfSignedDocument;
                }

                return true;
            }
            catch (Exception e)
            {
                _errorMessage = e.Message;
                return false;
            }
            finally
            {
                // Only the reader is closed here; if an exception is thrown before Close, the
                // stamper is left open.
                if (reader != null)
                {
                    reader.Close();
                }
 
            }

        }

        /// <summary>
        /// Deletes a named signature field from the pdf document assigned. If the delete operation is successful, the pdf document previously added will no longer contain the named field. The deleted document can be retrieved by calling the GetDocument method.
        /// Note: It is only possible to delete unsigned signature fields from a document that has not been signed yet; otherwise an error is returned.
        /// </summary>
        /// <returns>True if the operation is successful or false if the operation is unsuccessful.</returns>
        public bool Delete()
        {
            _errorMessage = null;
            Byte[] pdfSignedDocument = null;
            PdfReader reader = null;

            try
            {
                //trim field name
                if (!string.IsNullOrEmpty(_fieldName))
                {
                    _fieldName = _fieldName.Trim();
                }

                //load the document
                try
                {
                    // As in Add, a parse failure maps to the fixed bad-document message.
                    reader = new PdfReader(_pdfdocument);
                }
                catch
                {
                    _errorMessage = ERROR_MSG_BAD_DOC;
                    return false;
                }
                
                //verify that the field name is not null
                if (string.IsNullOrEmpty(_fieldName))
                {
                    _errorMessage = ERROR_MSG_FIELD_NAME_NULL_EMPTY_DELETE;
                    return false;
                }

                //if the document has already been signed, fields shouldn't be deleted.
                AcroFields acroFields = reader.AcroFields;
                // Once any field holds a signature, deleting is refused for the whole document,
                // not only for that field.
                var signList = acroFields.GetSignatureNames();

                if (signList != null)
                {
                    if (signList.Count > 0)
                    {
                        _errorMessage = ERROR_MSG_SIGNED_DOC_DELETE;
                        return false;
                    }
                }

                //ensure the document has unsigned signature fields
                var blankSignList = acroFields.GetBlankSignatureNames();

                // A null list and an empty list give the same message.
                if (blankSignList == null)
                {
                    _errorMessage = ERROR_MSG_BLANK_FIELDS_NOT_FOUND;
                    return false;
                }

                if (blankSignList.Count == 0)
                {
                    _errorMessage = ERROR_MSG_BLANK_FIELDS_NOT_FOUND;
                    return false;
                }
                
                // Match is exact and case-sensitive against the trimmed name.
                if (!blankSignList.Contains(_fieldName))
                {
                    _errorMessage = ERROR_MSG_BAD_FIELD_NAME_DELETE;
                    return false;
                }
                
                //delete the signature field and keep the resulting document
                using (MemoryStream memStreamDoc = new MemoryStream())
                {
                    // Without append mode the whole file is rewritten, which is acceptable because
                    // the document has no signatures to keep.
                    PdfStamper pdfStamper = new PdfStamper(reader, memStreamDoc, '\0', false);
                    pdfStamper.AcroFields.RemoveField(_fieldName);
                    pdfStamper.Close();

                    pdfSignedDocument = memStreamDoc.ToArray();

                    //replace the existing document with the new document that no longer has the signature field
                    _pdfdocument = pdfSignedDocument;
                }
                return true;
            }
            catch (Exception e)
            {
                _errorMessage = e.Message;
                return false;
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }
 
            }

        }

        /// <summary>
        /// Returns a signed or unsigned PDF with a digital signature field embedded to the pdf
        /// </summary>
        /// <returns>A byte array of type <see cref="byte"/> representing a PDF document containing a digital signature field based on the method called.</returns>
        public byte[] GetDocument()
        {
            return _pdfdocument;
        }

        /// <summary>
        /// Checks if a specified signature field name already exists in a PDF document
        /// </summary>
        /// <param name="pdfDocument">A byte array representing the PDF document to check</param>
        /// <param name="fieldName">The name of the signature field to look for</param>
        /// <returns>True if the field name already exists in the document, false if it doesn't exist</returns>
        /// <exception cref="Exception">Any thrown exception</exception>
        public static bool IsDuplicateFieldName(Byte[] pdfDocument, string fieldName)
        {
            // Checks blank fields first and signed fields only when no blank field matches; either
            // match counts as a duplicate.
            var foundMatch = false;
            PdfReader reader = null;

            try
            {
                reader = new PdfReader(pdfDocument);
                AcroFields acroFields = reader.AcroFields;

                //check for a duplicate field name in the blank signature list
                var blankSignList = acroFields.GetBlankSignatureNames();

                // The comparison is ordinal and case-sensitive, and the name is not trimmed here,
                // so callers pass a name that is already trimmed.
                foreach (var name in blankSignList)
                {
                    if (name == fieldName)
                    {
                        foundMatch = true;
                        break;
                    }
                }

                if (!foundMatch)
                {

                    //check for duplicate field name in the signature names list
                    var signList = acroFields.GetSignatureNames();

                    foreach (var name in signList)
                    {
                        if (name == fieldName)
                        {
                            foundMatch = true;
                            break;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Rethrowing with throw e resets the stack trace to this method.
                throw e;
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }

            }

            return foundMatch;
        }

        /// <summary>
        /// Checks if a specified page exists in a PDF document
        /// </summary>
        /// <param name="pdfDocument">A byte array representing the PDF document to check</param>
        /// <param name="pageNumber">PDF page number to check for</param>
        /// <returns>True if the page exists in the document, false if it doesn't exist</returns>
        /// <exception cref="Exception">Any thrown exception</exception>
        public static bool PageExists(Byte[] pdfDocument, int pageNumber)
        {
            var pageExists = false;
            PdfReader reader = null;

            try
            {
                // Checked before the document is parsed, so zero or a negative page returns false
                // even for an unreadable document.
                if (pageNumber <= 0)
                {
                    //smallest valid page number is 1 for a PDF
                    return pageExists;
                }

                reader = new PdfReader(pdfDocument);
                AcroFields acroFields = reader.AcroFields;
                var intPageCount = reader.NumberOfPages;

                // Pages are numbered from 1, so the page count itself is the last valid number.
                if (pageNumber <= intPageCount)
                {
                    pageExists = true;
                }

            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }

            }

            return pageExists;
        }

        #endregion
    }
}
