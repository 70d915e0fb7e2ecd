/*
 * Holds one client, without files, to be matched against or added to the cached portal list, and
 * reports the outcome through processed, clientCreated, clientUpdated, errors and errorMsg.
 * ClientCreateXML builds these objects from an XML list. FindClient searches CurrentPortalData's
 * list. CreateClient and UpdateClient call the PortalService ServiceEntry function and read the
 * reply through the shared PortalXML singleton. On success they refresh the cached list, so a
 * later FindClient sees the change.
 */
using System;
using System.Linq;
using ZALNETEC;

namespace SFP
{
    public class ClientCreate
    {
        public string first { get; set; }
        public string last { get; set; }
        public string email { get; set; }
        public string last4 { get; set; }
        public string encrytedSSN { get; set; }
        public bool processed { get; set; }
        public bool clientCreated { get; set; }
        public bool clientUpdated { get; set; }
        public bool errors { get; set; }
        public string errorMsg { get; set; }

        public ClientCreate()
        {
            
        }

        /// <summary>
        /// Always produces "Last, First (last4)" with trimmed parts, so a blank last name gives ",
        /// First (last4)". All three fields must be non-null.
        /// </summary>
        public string ClientPortalName()
        {
            return last.Trim() + ", " + first.Trim() + " (" + last4.Trim() + ")";
        }

        /// <summary>
        /// Matches on the SSN string first, and falls back to names only when no portal has that
        /// SSN. Duplicates at either stage set errors and return null.
        /// </summary>
        public PortalClient FindClient(bool bUseLinkedSSN)
        {
            PortalClient client = null;

            var clientsWithSSN = from clients in CurrentPortalData.Instance.clientList.AsQueryable()
                                 where clients.encrytedSSN.Equals(encrytedSSN)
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
                // Unlike Client.FindClient, this name fallback also accepts portals that already
                // hold an SSN, and it compares last4 exactly in both modes. NameLast4 checks first
                // name, last name and last4; other criteria add a case-insensitive email match.
                if (Globals.Instance.Criteria == MatchCriteria.NameLast4)
                    clientsWithSSN = from clients in CurrentPortalData.Instance.clientList.AsQueryable()
                                     where clients.first.ToUpper().Equals(first.ToUpper()) && clients.last.ToUpper().Equals(last.ToUpper()) && clients.last4.Equals(last4)
                                     select clients;
                else
                    clientsWithSSN = from clients in CurrentPortalData.Instance.clientList.AsQueryable()
                                     where clients.first.ToUpper().Equals(first.ToUpper()) && clients.last.ToUpper().Equals(last.ToUpper()) && clients.last4.Equals(last4) && clients.email.ToUpper().Equals(email.ToUpper())
                                     select clients;
                // Zero matches return null without setting errors.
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

        

        public void UpdateClient(PortalClient pClient)
        {
            try
            {
                PortalService.PortalServiceSoapClient ws = new PortalService.PortalServiceSoapClient();

                string strFunc = "UpdateClient,ClientInfoList";
                // The portal's own email is sent when it has one; otherwise this client's email is
                // used.
                string strData = pClient.ID.ToString() + '|' + ((string.IsNullOrEmpty(pClient.email)) ? email : pClient.email) + '|' + encrytedSSN;

                string ret = ws.ServiceEntry(strFunc, Globals.Instance.AcctNum, "", strData, "");
                PortalXML.Instance.LoadXML(ret);

                if (PortalXML.Instance.ErrorMessage().Length > 0)
                {
                    // Reply and exception messages overwrite errorMsg here, unlike the appending
                    // done in CreateClient.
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
            catch (System.Exception ex)
            {
                errors = true; errorMsg = ex.Message;
            }
        }

        public void CreateClient()
        {
            try
            {
                PortalService.PortalServiceSoapClient ws = new PortalService.PortalServiceSoapClient();

                string strFunc = "CreateClientA,ClientInfoList";
                // Pipe-separated fields in the order first|last|last4|email|SSN, so no field may
                // contain '|'.
                string strData = first + '|' + last + '|' + last4 + '|' + email + '|' + encrytedSSN;
                
                string ret = ws.ServiceEntry(strFunc, Globals.Instance.AcctNum, Globals.Instance.UserName, strData, ClientPortalName());
                PortalXML.Instance.LoadXML(ret);

                if (PortalXML.Instance.ErrorMessage().Length > 0)
                {
                    errors = true; errorMsg += PortalXML.Instance.ErrorMessage();
                }
                else if (PortalXML.Instance.ReturnCode().Equals("True"))
                {
                    clientCreated = true;
                    // Creation alone marks the record processed, and the list refresh lets
                    // FindClient find the new portal.
                    processed = true;
                    CurrentPortalData.Instance.clientList = PortalXML.Instance.GetClientList(true);
                    // A created client without an email still counts as created, but errors is set
                    // alongside clientCreated so the missing address is reported.
                    if(email.Length == 0)
                    {
                        errors = true; errorMsg += "Client has no email address.";
                    }
                }
                else
                {
                    errors = true;
                    // "Exists" replaces errorMsg; other failure codes set errors with no text.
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
    }
}
