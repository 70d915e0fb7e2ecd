using iTextSharp.text.pdf;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Evrinex.MultiPlatformSDK.Embed.PDFSignatureDictionaries
{
    /// <summary>
    /// The PDFSignDictionary class implements custom signature dictionaries and relies on the IPDFSignDictionary
    /// interface to define the custom dictionary name. Essentially a wrapper that wraps a dictionary into a custom signature dictionary) that need to be embedded within a digital signature.
    /// </summary>
    public class PDFSignDictionary
    {
        /// <summary>
        /// Held untrimmed; only the Name getter trims it.
        /// </summary>
        private string _name;                                           // Key name of the custom signature dictionary
        private string _errorMessage;                                   // Stores error messages if operations fail
        /// <summary>
        /// Kept alongside _customDictionary: AddItem and RemoveItem change both, but GetItem reads
        /// only the PdfDictionary.
        /// </summary>
        private Dictionary<string, string> _items;                      // KVP dictionary of items (name value pairs) added to the custom signature dictionary
        /// <summary>
        /// Created lazily by the first successful AddItem, so it is null until then unless
        /// SetCustomDictionary assigns one.
        /// </summary>
        private PdfDictionary _customDictionary;                        // Represents the custom signature dictionary

        private const string ERROR_MSG_DUPLICATE_NAME = "An item with the specified name already exists.";
        private const string ERROR_MSG_EMPTY_NULL_NAME = "The specified item name is null or empty.";
        private const string ERROR_MSG_INVALID_NAME = "The specified item name does not exist. Invalid name may have been provided.";
        private const string ERROR_MSG_KEY_NOT_FOUND = "The custom dictionary does not contain an item with the specified name.";
        private const string ERROR_MSG_DIC_NOT_FOUND = "Dictionary not initialized or dictionary reference not found.";

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="PDFSignDictionary"/> class.
        /// </summary>
        public PDFSignDictionary()
        {
            _items = new Dictionary<string, string>();
        }

        #endregion

        /// <summary>
        /// Gets or sets embedded signing dictionary's key name which will be embedded within the PDF signature.
        /// </summary>
        public string Name
        {
            get
            {
                // Null and empty both read back as null; a value of only spaces comes back as an
                // empty string after the trim.
                if (string.IsNullOrEmpty(_name))
                {
                    return null;
                }
                return _name.Trim();
            }
            set { _name = value; }
        }

        /// <summary>
        /// Gets the error message that describes why an operation failed. This property returns null if the operation succeeds.
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                return _errorMessage;
            }
        }

        /// <summary>
        /// Adds an item to an instance of the custom signature dictionary.
        /// The addition operation will fail if the item name already exists or is null or empty.
        /// </summary>
        /// <param name="name">The item name to add.</param>
        /// <param name="value">The item value to add.</param>
        /// <returns>True if the operation is successful or false if the operation is unsuccessful.</returns>
        public bool AddItem(string name, string value)
        {
            _errorMessage = null;
            try
            {
                //validate the specified name
                if (string.IsNullOrEmpty(name))
                {
                    // The argument exceptions are caught below and only set the error message;
                    // callers never see them thrown.
                    throw new ArgumentException(ERROR_MSG_EMPTY_NULL_NAME);
                }

                //trim the name
                name = name.Trim();

                //check for duplicate item
                if (_items.ContainsKey(name))
                {
                    // Duplicates are found after trimming, so " a" and "a" clash.
                    throw new ArgumentException(ERROR_MSG_DUPLICATE_NAME);
                }

                //add item to the internal dictionary store
                _items.Add(name, value);

                //create the custom dictionary if it doesn't exist yet
                if (_customDictionary == null)
                {
                    _customDictionary = new PdfDictionary();
                }

                // The name becomes a PDF name key and the value a PDF string.
                _customDictionary.Put(new PdfName(name), new PdfString(value));
                
                return true;
            }
            catch (ArgumentException ae)
            {
                _errorMessage = ae.Message;
                return false;
            }
            catch (Exception e)
            {
                _errorMessage = e.Message;
                return false;
            }
        }

        /// <summary>
        /// Removes an item from an instance of the custom dictionary. The operation will fail if the item name is null, empty, or the item name specified doesn't exist.
        /// </summary>
        /// <param name="name">The item name to remove</param>
        /// <returns>True if the operation is successful or false if the operation is unsuccessful.</returns>
        public bool RemoveItem(string name)
        {
            _errorMessage = null;
            try
            {
                //validate the specified name
                if (string.IsNullOrEmpty(name))
                {
                    throw new ArgumentException(ERROR_MSG_EMPTY_NULL_NAME);
                }

                //trim the name
                name = name.Trim();
            
                //check if the custom dictionary does not already exist
                if (_customDictionary == null)
                {
                    // Fails before _items is touched, so a dictionary that was never created
                    // reports this message even if the name is unknown.
                    throw new Exception(ERROR_MSG_DIC_NOT_FOUND);
                }

                //ensure items collection is populated with the name specified
                if (_items.ContainsKey(name))
                {
                    _items.Remove(name);
                }
                else
                {
                    // The name must exist in _items; a key that is present only in a dictionary
                    // assigned by SetCustomDictionary is not removed.
                    throw new Exception(ERROR_MSG_INVALID_NAME);
                }

                //update the existing dictionary 
                _customDictionary.Remove(new PdfName(name));

                return true;
            }
            catch (ArgumentException ae)
            {
                _errorMessage = ae.Message;
                return false;
            }
            catch (Exception e)
            {
                _errorMessage = e.Message;
                return false;
            }
        }

        /// <summary>
        /// Gets the item value with the specified item name. This returns a null value if the item name doesn't exist or the name parameter is null or empty.
        /// </summary>
        /// <param name="name">The item name to retrieve</param>
        /// <returns>A string representing the item with the specified name if the operation is a success, otherwise null.</returns>
        public string GetItem(string name)
        {
            _errorMessage = null;
            try
            {
                string itemValue = null;

                //validate the specified name
                if (string.IsNullOrEmpty(name))
                {
                    throw new ArgumentException(ERROR_MSG_EMPTY_NULL_NAME);
                }

                //trim name
                name = name.Trim();

                //check if custom dictionary contains the item
                PdfName pdfName = new PdfName(name);

                // A missing dictionary is reported before the key lookup, with a separate message.
                if (_customDictionary == null)
                {
                    throw new Exception(ERROR_MSG_DIC_NOT_FOUND);
                }

                if (!_customDictionary.Contains(pdfName))
                {
                    throw new Exception(ERROR_MSG_KEY_NOT_FOUND);
                }

                // Reads from the PdfDictionary and not from _items, so it also sees entries that
                // came in through SetCustomDictionary.
                itemValue = _customDictionary.GetAsString(pdfName).ToString();

                return itemValue;
            }
            catch (Exception e)
            {
                _errorMessage = e.Message;
                return null;
            }
        }

        /// <summary>
        /// Gets a collection of key-value pairs representing the items contained in this PDFSignDictionary instance.
        /// </summary>
        internal Dictionary<string, string> GetItems()
        {
            // Returns the live internal dictionary, not a copy.
            return _items;
        }

        /// <summary>
        /// Replaces the PdfDictionary without changing _items, so the two can disagree afterward.
        /// </summary>
        internal void SetCustomDictionary(PdfDictionary customDictionary)
        {
            _customDictionary = customDictionary;
        }

        internal PdfDictionary GetCustomDictionary()
        {
            return _customDictionary;
        }

        
    }
}
