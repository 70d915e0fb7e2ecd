/*
 * Calls the portal SOAP service's ServiceEntry operation with a comma-separated opcode string and
 * the account number from Globals.Instance. One helper returns the raw reply; the others load it
 * into the PortalXML singleton and replace its content, so PortalXML should be read only after
 * such a call. Each helper creates a new client per call and rethrows any failure as a plain
 * Exception with a fixed prefix.
 */
using System;
using System.Windows.Forms;
using System.ServiceModel;
using System.Xml.Serialization;
using System.Runtime.Serialization.Formatters;
using SFP.PortalService;

namespace SFP
{
    public class Utility
    {
        /// <summary>
        /// Returns the text after the last delimter, e.g. "C:\docs\a.pdf" with "\" gives "a.pdf".
        /// With no match, LastIndexOf gives -1 and the whole path comes back. A null argument
        /// throws inside the try and yields an empty string.
        /// </summary>
        public static string FileName(string path, string delimter)
        {
            string fileName = "";
            try
            {
                fileName = path.Substring(path.LastIndexOf(delimter)+1);
            }
            catch { }
            return fileName;
        }

   

        public static string CallAuthenticatePortalCreds(string un, string pwd, string DesiredData)
        {
                string rslt="";

                try
                {

                    SFP.PortalService.PortalServiceSoapClient ws = new SFP.PortalService.PortalServiceSoapClient();

                    string opcodes = "Authenticate,PortalData";
                    if (!string.IsNullOrEmpty(DesiredData))
                    {
                        // For example, DesiredData "ClientInfoList" yields
                        // "Authenticate,PortalData,ClientInfoList", and the reply is returned
                        // unparsed.
                        opcodes += "," + DesiredData;
                    }

                   return   ws.ServiceEntry(opcodes, Globals.Instance.AcctNum, un, pwd, "");

                }
                catch (Exception ex)
                {
                  throw new Exception("Error connecting to BradaTor: " + ((rslt.Length > 0) ? rslt : ex.Message));
                }
            
        }

        public static bool AccountHasPortal()
        {
            string rslt = "";
            try
            {

                SFP.PortalService.PortalServiceSoapClient ws = new SFP.PortalService.PortalServiceSoapClient();

                string opcodes = "DomainName";


                // Login, password and link are all empty, so only the account number identifies
                // the request.
                rslt = ws.ServiceEntry(opcodes, Globals.Instance.AcctNum, "", "","");
                PortalXML.Instance.LoadXML(rslt);
                return PortalXML.Instance.ValidAccount();

            }
            catch (Exception ex)
            {
                // rslt is non-empty only when the service replied but loading or validating
                // failed, so the message then shows the raw reply instead of the exception text.
                throw new Exception("Error connecting to BradaTor: " + ((rslt.Length > 0) ? rslt : ex.Message));
            }

        }



        public static void CallGetPortalClients()
        {
            string rslt = "";
            try
            {

                SFP.PortalService.PortalServiceSoapClient ws = new SFP.PortalService.PortalServiceSoapClient();

                string opcodes = "ClientInfoList";


                rslt = ws.ServiceEntry(opcodes, Globals.Instance.AcctNum, "", "","");
                PortalXML.Instance.LoadXML(rslt);

            }
            catch (Exception ex)
            {
                throw new Exception("Error connecting to BradaTor: " + ((rslt.Length > 0) ? rslt : ex.Message));
            }

        }

        public static void GetClientFolders(string ClientPortalName)
        {

            string rslt = "";

            try
            {

                SFP.PortalService.PortalServiceSoapClient ws = new SFP.PortalService.PortalServiceSoapClient();

                string opcodes = "UploadFolders";

                // The client portal name travels in the ClientPortalLink parameter.
                rslt = ws.ServiceEntry(opcodes, Globals.Instance.AcctNum, "", "", ClientPortalName);
                PortalXML.Instance.LoadXML(rslt);

            }
            catch (Exception ex)
            {
                throw new Exception("Error connecting to BradaTor: " + ((rslt.Length > 0) ? rslt : ex.Message));
            }

        }



    }
}
