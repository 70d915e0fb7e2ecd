/*
 * Holds one client's identity, file list and outcome flags, and carries it through the portal web
 * service: matching against the cached portal list in CurrentPortalData, creating or updating a
 * portal, and uploading files. FindClient yields the PortalClient that UpdateClient, UploadFile
 * and UploadFiles take as input. CreateClient and UpdateClient read the service reply through the
 * shared PortalXML singleton. On success they replace CurrentPortalData's client list, so a later
 * FindClient sees the change. The create, update and upload methods catch exceptions inside their
 * try blocks and report them through errors and errorMsg instead of throwing; some paths append to
 * errorMsg and others overwrite it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.ServiceModel;
using ZALNETEC;

namespace SFP
{
    public class Client
    {
        public string first { get; set; }
        public string last { get; set; }
        public string email { get; set; }
        public string last4 { get; set; }
        /// <summary>
        /// Compared as stored text against PortalClient.encrytedSSN; nothing here decrypts it.
        /// </summary>
        public string encryptedSSN { get; set; }
        /// <summary>
        /// When set, lets FindClient(true) search for a different portal than encryptedSSN would
        /// find.
        /// </summary>
        public string linkSSN { get; set; }
        public List<ClientFile> files { get; set; }
        /// <summary>
        /// Set only by UploadFiles: true once no entry in files is left unuploaded.
        /// </summary>
        public bool processed { get; set; }
        public bool partiallyProcessed { get; set; }
        public bool clientCreated { get; set; }
        public bool clientUpdated { get; set; }
        /// <summary>
        /// errors and errorMsg collect failures from every method; errorMsg starts null, and
        /// appending to null simply yields the appended text.
        /// </summary>
        public bool errors { get; set; }
        public string errorMsg { get; set; }
        /// <summary>
        /// The portalName of the last portal that accepted a file from this client.
        /// </summary>
        public string portalUploadedTo { get; set; }

        private Int64 fileSize;

        public Client()
        {
            fileSize = 0;
        }

        /// <summary>
        /// Builds the display name that CreateClient sends: "Last, First (last4)" with each part
        /// trimmed, or "First (last4)" when last is blank. For last "Doe ", first "Jo" and last4
        /// "1234" it gives "Doe, Jo (1234)". first, last and last4 must be non-null, because Trim
        /// runs before any null check.
        /// </summary>
        public string ClientPortalName()
        {
            return ((!string.IsNullOrEmpty(last.Trim())) ? last.Trim() + ", " : "") + first.Trim() + " (" + last4.Trim() + ")";
        }

        /// <summary>
        /// Returns the single matching portal or null. It matches on the stored SSN string first,
        /// and falls back to a name match only when no portal carries that SSN. Two or more hits at
        /// either stage set errors and return null instead of picking one.
        /// </summary>
        public PortalClient FindClient(bool bUseLinkedSSN)
        {
            PortalClient client = null;

            string SSN = "";
            // With bUseLinkedSSN the linked SSN wins when present. An empty linkSSN falls back to
            // encryptedSSN, so passing true for an unlinked client behaves like false.
            if (bUseLinkedSSN)
            {
                SSN = (string.IsNullOrEmpty(linkSSN)) ? encryptedSSN : linkSSN;
            }
            else
            {
                SSN = encryptedSSN;
            }

            // The query is deferred, so each Count() and ElementAtOrDefault below re-runs it over
            // the current clientList.
            var clientsWithSSN = from clients in CurrentPortalData.Instance.clientList.AsQueryable()
                                 where clients.encrytedSSN.Equals(SSN)
                                 select clients;
            if (clientsWithSSN.Count() == 1)
            {
                client = clientsWithSSN.ElementAtOrDefault(0);
            }
            else if (clientsWithSSN.Count() > 1)
            {
                errors = true; errorMsg += "Duplicate client portal found.";
            }
            else
            {
                // Reached when no portal carries the SSN. Only a linked search records this note,
                // and it does not set errors, so the client still goes on to the name match.
                if (!string.IsNullOrEmpty(linkSSN))
                {
                    //means the linked SSN caused an issue ( was not found.. use primary data)
                    if (bUseLinkedSSN)
                    {
                        errorMsg += "Could not find linked client portal.  Sending organizer to primary client portal.";
                    }
                }
                // NameLast4 matches first and last name ignoring case and last4 exactly. Any other
                // criteria also require a case-insensitive email match and compare last4 ignoring
                // case. Both modes exclude portals that already hold an SSN, so a portal stored
                // with a different SSN is never matched by name.
                if (Globals.Instance.Criteria == MatchCriteria.NameLast4)
                    clientsWithSSN = from clients in CurrentPortalData.Instance.clientList.AsQueryable()
                                     where clients.first.ToUpper().Equals(first.ToUpper()) && clients.last.ToUpper().Equals(last.ToUpper()) && clients.last4.Equals(last4) && string.IsNullOrEmpty(clients.encrytedSSN)
                                     select clients;
                else
                    clientsWithSSN = from clients in CurrentPortalData.Instance.clientList.AsQueryable()
                                     where clients.first.ToUpper().Equals(first.ToUpper()) && clients.last.ToUpper().Equals(last.ToUpper()) && clients.last4.ToUpper().Equals(last4.ToUpper()) && clients.email.ToUpper().Equals(email.ToUpper()) && string.IsNullOrEmpty(clients.encrytedSSN)
                                     select clients;
                // Zero name matches return null without setting errors.
                if (clientsWithSSN.Count() == 1)
                {
                    client = clientsWithSSN.ElementAtOrDefault(0);
                }
                else if (clientsWithSSN.Count() > 1)
                {
                    errors = true; errorMsg += "Duplicate client portal found.";
                }

            }

            return client;
        }

        /// <summary>
        /// Sends the client as one pipe-separated string, first|last|last4|email|encryptedSSN, with
        /// ClientPortalName as the portal name, so no field may contain '|'.
        /// </summary>
        public void CreateClient()
        {
            try
            {
                PortalService.PortalServiceSoapClient ws = new PortalService.PortalServiceSoapClient();

                string strFunc = "CreateClientA,ClientInfoList";
                string strData = first + '|' + last + '|' + last4 + '|' + email + '|' + encryptedSSN;
                
                string ret = ws.ServiceEntry(strFunc, Globals.Instance.AcctNum, Globals.Instance.UserName, strData, ClientPortalName());
                // LoadXML replaces the reply held in the shared PortalXML singleton. ErrorMessage
                // and ReturnCode read that reply, so they must follow this call and come before
                // any other service reply is loaded.
                PortalXML.Instance.LoadXML(ret);

                // A reply error message takes priority over the return code.
                if (PortalXML.Instance.ErrorMessage().Length > 0)
                {
                    errors = true; errorMsg += PortalXML.Instance.ErrorMessage();
                }
                else if (PortalXML.Instance.ReturnCode().Equals("True"))
                {
                    clientCreated = true;
                    // The cached portal list is rebuilt from this reply, so FindClient sees the
                    // new portal without a separate fetch.
                    CurrentPortalData.Instance.clientList = PortalXML.Instance.GetClientList(true);
                }
                else
                {
                    errors = true;
                    // Any other return code is a failure. "Exists" replaces errorMsg and discards
                    // earlier text; other codes set errors with no message.
                    if (PortalXML.Instance.ReturnCode() == "Exists")
                    {
                        errorMsg = "A client portal with this name already exists.";
                    }
                }
            }
            catch (System.Exception ex)
            {
                errors = true; errorMsg += ex.Message;
            }
        }

        /// <summary>
        /// Sends the portal ID, an email and this client's encryptedSSN to the service's
        /// UpdateClient function. The portal's own email is kept when it has one; otherwise this
        /// client's email is used. Unlike CreateClient, error text here replaces errorMsg instead
        /// of appending to it.
        /// </summary>
        public void UpdateClient(PortalClient pClient)
        {
            try
            {
                PortalService.PortalServiceSoapClient ws = new PortalService.PortalServiceSoapClient();

                string strFunc = "UpdateClient,ClientInfoList";
                string strData = pClient.ID.ToString() + '|' + ((string.IsNullOrEmpty(pClient.email)) ? email : pClient.email) + '|' + encryptedSSN;

                // User name and display name are sent empty for this function.
                string ret = ws.ServiceEntry(strFunc, Globals.Instance.AcctNum, "", strData, "");
                PortalXML.Instance.LoadXML(ret);

                if (PortalXML.Instance.ErrorMessage().Length > 0)
                {
                    errors = true; errorMsg = PortalXML.Instance.ErrorMessage();
                }
                else if (PortalXML.Instance.ReturnCode().Equals("True"))
                {
                    clientUpdated = true;
                    CurrentPortalData.Instance.clientList = PortalXML.Instance.GetClientList(true);
                }
                else
                {
                    errors = true;
                }
            }
            catch(System.Exception ex)
            {
                errors = true; errorMsg = ex.Message;
            }
        }

        /// <summary>
        /// Uploads one file into Users\Clients\&lt;clientPath&gt; on the portal's domain. It
        /// returns InsufficientPortalSpace only when the file does not fit. A missing file, a
        /// rejected upload or an exception still return Success, so callers must also check errors.
        /// </summary>
        public ExitCode UploadFile(string clientPath, ClientFile file, PortalClient pClient, bool bsendEmail, SFPFileType type)
        {
            ExitCode retVal = ExitCode.Success;
            try
            {
                if (!file.fileExists())
                {
                    errors = true; errorMsg += " File " + file.filePath + " does not exist.";
                }
                else
                {
                    // FileSize is in whole kilobytes (see ClientFile) and is compared directly
                    // with PortalRemaining.
                    if (file.FileSize > CurrentPortalData.Instance.PortalRemaining)
                    {
                        retVal = ExitCode.InsufficientPortalSpace;
                    }
                    else
                    {
                        // The whole file is read into one array; the (int) cast limits this to
                        // files under 2 GB.
                        FileStream fs = File.OpenRead(file.filePath);
                        byte[] bytes = new byte[fs.Length];
                        fs.Read(bytes, 0, (int)fs.Length);
                        fs.Close();

                        PortalService.PortalServiceSoapClient ws = new PortalService.PortalServiceSoapClient();

                        string fileName = Utility.FileName(file.filePath, Path.DirectorySeparatorChar.ToString());
                        string actualFolder = "Users\\Clients\\" + clientPath;
                        string sreturn = string.Empty; 
                        // Organizers and other files go to different service methods with the same
                        // arguments.
                        if (type == SFPFileType.Organizer)
                        {
                            sreturn = ws.UploadOrganizer(bytes, fileName, CurrentPortalData.Instance.DomainName, actualFolder, Globals.Instance.UserName, Globals.Instance.Password, pClient.portalName, bsendEmail, "PORTAL_SERVICE_KEY");
                        }
                        else
                        {
                            sreturn = ws.UploadFile(bytes, fileName, CurrentPortalData.Instance.DomainName, actualFolder, Globals.Instance.UserName, Globals.Instance.Password, pClient.portalName, bsendEmail, "PORTAL_SERVICE_KEY");
                        }
                        // An "Email Error" reply is treated as an upload: the file is marked and
                        // charged against the space counters, and the email problem is then
                        // reported.
                        if (sreturn.Equals("OK") || sreturn.Contains("Email Error"))
                        {
                            file.uploaded = true;
                            portalUploadedTo = pClient.portalName;
                            // The local counters are adjusted so that later size checks in this
                            // run use the reduced remaining space.
                            CurrentPortalData.Instance.PortalRemaining -= file.FileSize;
                            CurrentPortalData.Instance.PortalUsed += file.FileSize;
                            if (!sreturn.Equals("OK"))
                            {
                                errors = true;
                                // This text in the reply is turned into a message about the
                                // missing address; other email errors are appended as received.
                                if (sreturn.Contains("Parameter name: address"))
                                {
                                    errorMsg += " Could not send notification email - no email address defined";
                                }
                                else
                                {
                                    errorMsg += " " + sreturn;
                                }
                            }
                        }
                        else
                        {
                            errors = true;
                            errorMsg += " " + sreturn;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // An exception overwrites errorMsg, dropping any messages already appended.
                errors = true; errorMsg = ex.Message;
            }

            return retVal;
        }

        /// <summary>
        /// Uploads each entry of files into the portal's folder plus
        /// CurrentPortalData.FromPreparerFolder, always asking the service to send the notification
        /// email. A missing file or a rejected upload is recorded and skipped. The first file that
        /// exceeds PortalRemaining stops the loop with InsufficientPortalSpace.
        /// </summary>
        public ExitCode UploadFiles(PortalClient pClient, SFPFileType type)
        {
            ExitCode retVal = ExitCode.Success;
            try
            {
                foreach (ClientFile file in files)
                {
                    if (!file.fileExists())
                    {
                        errors = true; errorMsg += " File " + file.filePath + " does not exist.";
                        continue;
                    }

                    if (file.FileSize > CurrentPortalData.Instance.PortalRemaining)
                    {
                        retVal = ExitCode.InsufficientPortalSpace;
                        // Files after this one are not attempted. With three files where the
                        // second is too large, the first is uploaded, the loop ends, and processed
                        // comes out false.
                        break;
                    }

                    FileStream fs = File.OpenRead(file.filePath);
                    byte[] bytes = new byte[fs.Length];
                    fs.Read(bytes, 0, (int)fs.Length);
                    fs.Close();

                    PortalService.PortalServiceSoapClient ws = new PortalService.PortalServiceSoapClient();

                    string fileName = Utility.FileName(file.filePath, Path.DirectorySeparatorChar.ToString());
                    // Unlike UploadFile, the folder is built from the portal name instead of being
                    // passed in.
                    string actualFolder = "Users\\Clients\\" + pClient.portalName + CurrentPortalData.Instance.FromPreparerFolder;
                    string sreturn = string.Empty;
                    if (type == SFPFileType.Organizer)
                    {
                        sreturn = ws.UploadOrganizer(bytes, fileName, CurrentPortalData.Instance.DomainName, actualFolder, Globals.Instance.UserName, Globals.Instance.Password, pClient.portalName, true, "PORTAL_SERVICE_KEY");
                    }
                    else
                    {
                        sreturn = ws.UploadFile(bytes, fileName, CurrentPortalData.Instance.DomainName, actualFolder, Globals.Instance.UserName, Globals.Instance.Password, pClient.portalName, true, "PORTAL_SERVICE_KEY");
                    }
                    if (sreturn.Equals("OK") || sreturn.Contains("Email Error"))
                    {
                        file.uploaded = true;
                        portalUploadedTo = pClient.portalName;
                        CurrentPortalData.Instance.PortalRemaining -= file.FileSize;
                        CurrentPortalData.Instance.PortalUsed += file.FileSize;
                        if (!sreturn.Equals("OK"))
                        {
                            errors = true;
                            if (sreturn.Contains("Parameter name: address"))
                            {
                                errorMsg += " Could not send notification email - no email address defined";
                            }
                            else
                            {
                                errorMsg += " " + sreturn;
                            }
                        }
                    }
                    else
                    {
                        errors = true;
                        errorMsg += " " + sreturn;
                        continue;
                    }
                }
            }
            catch (System.Exception ex)
            {
                errors = true; errorMsg = ex.Message;
            }
            // Runs after the try block, so it also reflects an exception partway through the loop.
            // An empty files list gives true.
            processed = files.Where(u => u.uploaded == false).Select(p => p).Count() == 0 ? true : false;
            return retVal;
        }
    }
}
