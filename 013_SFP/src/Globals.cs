/*
 * Holds the program-wide settings and state in one shared instance, and loads and saves the file
 * upload XML. On creation it derives the reports folder, the default organizer XML path and the
 * DDM logins path from the application folder, then loads DDM preparers from the logins file.
 * ValidateUploadFileInput reads a given or default XML through FileUploadXML into a list of Client
 * entries and a preparer name, and maps missing files and read or parse failures to ExitCode
 * values. After processing, SaveUnproccessedToFile writes the clients still unprocessed, with only
 * their not-yet-uploaded files, back to the default organizer XML in the same shape, so a later
 * run without a valid input path picks them up. ValidateClientCreateInput loads client creation
 * lists through ClientCreateXML the same way, with no default fallback.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using System.Linq;

namespace SFP
{
    /// <summary>
    /// The constructor is private and the static field below creates the instance once, so every
    /// caller shares the same paths, lists and login values.
    /// </summary>
    public sealed class Globals
    {
        public const string FileKey = "CHANGEME";

        private Globals()
        {
            // The reports path keeps a trailing separator because defaultOrganizerXML is built by
            // plain concatenation: with C:\BELRITEC12\ as the app path this gives
            // C:\BELRITEC12\REPORTS\ and then C:\BELRITEC12\REPORTS\OrganizerXML.xml.
            reportsPath = Path.Combine(CurrentAppPath(), "REPORTS") + Path.DirectorySeparatorChar;
            // DDMLoginsXML must be assigned before the next-but-one line, because DDMPreparerXML
            // is constructed from this path.
            DDMLoginsXML = Path.Combine(CurrentAppPath(), "DDM", "SCODES.DAT");
            defaultOrganizerXML = reportsPath + "OrganizerXML.xml";
            ddmpreparerXML = new DDMPreparerXML(DDMLoginsXML);
        }

        /// <summary>
        /// Created during type initialization, so an exception from CurrentAppPath or the
        /// DDMPreparerXML constructor surfaces on first access as a TypeInitializationException.
        /// </summary>
        private static readonly Globals instance = new Globals();

        public static Globals Instance
        {
            get
            {
                return instance;

            }
        }

        private BatchType batchtype;
        public BatchType batchType
        {
            get
            {
                return batchtype;
            }
            set
            {
                batchtype = value;
            }
        }

        private int acctnum;
        public int AcctNum
        {
            get
            {
                return acctnum;
            }
            set
            {
                acctnum = value;
            }
        }

        private string username = string.Empty;
        public string UserName
        {
            get
            {
                return username;
            }
            set
            {
                username = value;
            }
        }

        private string password = string.Empty;
        public string Password
        {
            get
            {
                return password;
            }
            set
            {
                password = value;
            }
        }

        private string xmlPath = string.Empty;
        public string XmlPath
        {
            get
            {
                return xmlPath;
            }
            set
            {
                xmlPath = value;
            }
        }

        /// <summary>
        /// Both lists stay null until the matching Validate call succeeds; SaveUnproccessedToFile
        /// queries fileUploadList directly, so ValidateUploadFileInput must have loaded it first.
        /// </summary>
        public List<Client> fileUploadList { get; set; }
        public List<ClientCreate> createClientList { get; set; }

        private string reportsPath = string.Empty;
        public string DDMLoginsXML = string.Empty;
        private DDMPreparerXML ddmpreparerXML;

        // Read-Only
        public DDMPreparerXML DDMPreparers
        {
            get
            {
                return ddmpreparerXML;
            }
        }

        private string preparer = string.Empty;
        public string Preparer
        {
            get
            {
                return preparer;
            }
            set
            {
                preparer = value;
            }
        }

        public string ReportsPath
        {
            get
            {
                return reportsPath;
            }
        }

        private string defaultOrganizerXML = string.Empty;
        public string DefaultOrganizerXML
        {
            get
            {
                return defaultOrganizerXML;
            }
        }


        /// <summary>
        /// Until a caller sets them, portal creation is on and clients are matched by NameLast4.
        /// </summary>
        private bool createPortalAlways = true;
        private MatchCriteria matchCriteria = MatchCriteria.NameLast4;

        public MatchCriteria Criteria
        {
            get { return matchCriteria; }
            set { matchCriteria = value; }
        }

        public bool CreatePortal
        {
            get { return createPortalAlways; }
            set { createPortalAlways = value; }
        }

        private string _OutputReport = string.Empty;
        public string OutputReportPath
        {
            get { return _OutputReport; }
            set { _OutputReport = value; }
        }


        /// <summary>
        /// Returns the folder up to three characters past the first "BELRITEC" (in any case) in the
        /// base directory. For "C:\BELRITEC12\BIN\", "BELRITEC" starts at index 3, so the result is the
        /// first 14 characters, "C:\BELRITEC12\". Without "BELRITEC" in the path, the fixed default
        /// BELRITEC12 folder on the root of the program's drive is returned.
        /// </summary>
        public string CurrentAppPath()
        {
            try
            {
                string path = AppDomain.CurrentDomain.BaseDirectory;
                string productFolder = "BELRITEC";
                // The match is located in an upper-cased copy, but the substring is cut from the
                // original path, so the returned folder keeps its original casing.
                if (path.ToUpper().Contains(productFolder))
                    return path.Substring(0, path.ToUpper().IndexOf(productFolder) + 11);
                // For a base directory on C:\ this yields C:\BELRITEC12\, ending in a separator.
                return Path.Combine(Path.GetPathRoot(path), "BELRITEC12") + Path.DirectorySeparatorChar;
            }
            catch (Exception ex)
            {
                // Only the message of the original exception survives; its type and stack trace
                // are not carried into the new one.
                throw new Exception("CurrentAppPath() exception: " + ex.Message);
            }
        }

        public ExitCode ValidateUploadFileInput(string inputXML)
        {
            // Starts as "missing" so that any branch that doesn't find a file leaves this result.
            ExitCode exitcode = ExitCode.InputXMLFileDoesNotExist;
            try
            {
                // File.Exists returns false rather than throwing for a null, empty or inaccessible
                // path, so any such input falls through to the default organizer XML.
                if (File.Exists(inputXML))
                {
                    // XmlPath is set before reading, so after an InputXMLInvalid result it still
                    // names the file that failed to parse.
                    XmlPath = inputXML;
                    exitcode = ExitCode.Success;
                }
                else
                {
                    if (File.Exists(DefaultOrganizerXML))
                    {
                        XmlPath = DefaultOrganizerXML;
                        exitcode = ExitCode.Success;
                    }
                    else
                    {
                        exitcode = ExitCode.InputXMLFileDoesNotExist;
                    }
                }

                if (exitcode == ExitCode.Success)
                {
                    // A read error, malformed XML, a Client or File missing a required attribute,
                    // or more than one Preparer element all land in the catch as InputXMLInvalid;
                    // the list is assigned before Preparer, so a preparer failure leaves the new
                    // list beside the old preparer name.
                    string xml = File.ReadAllText(XmlPath);
                    FileUploadXML xdoc = new FileUploadXML(xml);
                    fileUploadList = xdoc.GetFileUploadList();

                    Preparer = xdoc.PreparerName();
                }

            }
            catch (Exception TraceE)
            { 
                string cX = TraceE.Message; 
                exitcode = ExitCode.InputXMLInvalid;
            }
            return exitcode;
        }

        public ExitCode ValidateClientCreateInput(string inputXML)
        {
            ExitCode exitcode = ExitCode.InputXMLFileDoesNotExist;
            try
            {
                // There is no fallback file here; a missing file returns InputXMLFileDoesNotExist
                // and leaves createClientList as it was.
                if (File.Exists(inputXML))
                {
                    XmlPath = inputXML;
                    exitcode = ExitCode.Success;
                }
                else
                {
                    exitcode = ExitCode.InputXMLFileDoesNotExist;
                }

                if (exitcode == ExitCode.Success)
                {
                    // Read or parse failures from ClientCreateXML end in the catch below and
                    // return InputXMLInvalid.
                    string xml = File.ReadAllText(XmlPath);
                    ClientCreateXML xdoc = new ClientCreateXML(xml);
                    createClientList = xdoc.GetClientCreateList();
                }

            }
            catch (Exception TraceE)
            {
                string cX = TraceE.Message;
                exitcode = ExitCode.InputXMLInvalid;
            }
            return exitcode;
        }

        public void SaveUnproccessedToFile()
        {
            // The query is deferred, so Count and the XML builder each evaluate it against the
            // current state of the list.
            var information = from n in fileUploadList.AsQueryable()
                              where n.processed.Equals(false)
                              select n;

            if (information.Count() > 0)
            {
                // The layout mirrors what GetFileUploadList reads back, including the encryptSSN
                // attribute for the encryptedSSN field; the extra files wrapper is harmless
                // because File elements are found with Descendants. A client still unprocessed but
                // with every file uploaded is written with an empty files element.
                XDocument xdoc = new XDocument(
                                     new XElement("FileUpload",
                                         new XElement("Preparer", Globals.Instance.Preparer),
                                         new XElement("Clients",
                                             from d in information
                                             select new XElement("Client",
                                                 (new XAttribute("first", d.first)),
                                                 (new XAttribute("last", d.last)),
                                                 (new XAttribute("email", d.email)),
                                                 (new XAttribute("last4", d.last4)),
                                                 (new XAttribute("encryptSSN", d.encryptedSSN)),
                                                 (new XAttribute("linkSSN", d.linkSSN)),
                                                 new XElement("files",
                                                     from f in d.files.Where(f => f.uploaded.Equals(false))
                                                         select new XElement("File", new XAttribute("path", f.filePath))))
                                        )
                                     )
                                 );

                // Overwrites the default organizer XML, the same file ValidateUploadFileInput
                // falls back to when its input path doesn't exist.
                xdoc.Save(Globals.Instance.DefaultOrganizerXML);
            }
            else
            {
                // With nothing left to process, the leftover file is removed so a later fallback
                // load doesn't pick up finished work.
                if (File.Exists(Globals.Instance.DefaultOrganizerXML))
                {
                    File.Delete(Globals.Instance.DefaultOrganizerXML);
                }
            }
        }

    }

    /// <summary>
    /// Parses an upload XML string once and answers queries over it; each failure is rethrown as a
    /// plain Exception carrying only the original message, which ValidateUploadFileInput turns into
    /// InputXMLInvalid.
    /// </summary>
    public class FileUploadXML
    {
        private XDocument _xdoc = new XDocument();

        public FileUploadXML(string xml)
        {
            try
            {
                using (StringReader reader = new StringReader(xml))
                {
                    // XDocument.Load throws an XmlException for malformed text, which the catch
                    // below rewraps.
                    _xdoc = XDocument.Load(reader);
                    reader.Dispose();
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        public string PreparerName()
        {
            string _preparer = string.Empty;

            try
            {
                var preparers = from items in _xdoc.Descendants("Preparer")
                            select items;

                // Descendants finds Preparer at any depth; SingleOrDefault gives null when there
                // is none, leaving the empty-string result, and throws when there are two or more.
                if (preparers.SingleOrDefault() != null)
                {
                    _preparer = preparers.SingleOrDefault().Value;
                }

            }
            catch(Exception ex)
            {
                throw new Exception(ex.Message);
            }
            
            return _preparer;
        }

        public List<Client> GetFileUploadList()
        {
            List<Client> _clientFileUploadList = new List<Client>();

            try
            {
                // Client elements are found at any depth; Attribute returns null for a missing
                // attribute, so reading Value then throws and the whole load fails rather than
                // skipping that client.
                _clientFileUploadList = (from items in _xdoc.Descendants("Client")
                                               select new Client
                                                        {
                                                            first = items.Attribute("first").Value,
                                                            last = items.Attribute("last").Value,
                                                            email = items.Attribute("email").Value,
                                                            last4 = items.Attribute("last4").Value,
                                                            encryptedSSN = items.Attribute("encryptSSN").Value,
                                                            linkSSN = items.Attribute("linkSSN").Value,
                                                            files = (from innerItems in items.Descendants("File")
                                                                     select new ClientFile
                                                            {
                                                                // Each file starts with size 0 and not uploaded, and
                                                                // each client with every status flag false, so a
                                                                // freshly loaded list counts as entirely pending for
                                                                // SaveUnproccessedToFile.
                                                                filePath = innerItems.Attribute("path").Value,
                                                                FileSize = 0L,
                                                                uploaded = false
                                                                
                                                                })
                                                                .ToList(),
                                                              processed = false,
                                                              clientCreated = false,
                                                              clientUpdated = false,
                                                              errors = false,
                                                              errorMsg = null
                                                                    
                                                        })
                            .ToList();

  
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return _clientFileUploadList;
        }
    }
}
