/*
 * Runs the client-create batch against the portal. It reads the portal's current clients into
 * CurrentPortalData, then sorts each input client into create, update or nothing to do. It ends by
 * exporting the report, which alone decides between Success and ErrorExportingReport.
 */
using System;
using SFP.classes;
using ZALNETEC;

namespace SFP
{
    /// <summary>
    /// Batch 2: creates the portal of each client of the input XML that has none, gives a found
    /// portal the client's SSN and email, and writes ClientCreateRPT.htm.
    /// </summary>
    public static class ProcessClientCreate
    {
        public static ExitCode Execute()
        {
            Utility.CallGetPortalClients();
            // An error in the client-list reply throws rather than returning an exit code.
            if (PortalXML.Instance.ErrorMessage().Length > 0) throw new Exception(PortalXML.Instance.ErrorMessage());
            CurrentPortalData.Instance.clientList = PortalXML.Instance.GetClientList(true);
            foreach (ClientCreate client in Globals.Instance.createClientList)
            {
                PortalClient pClient = client.FindClient(false);
                if (pClient == null)
                {
                    // A client already flagged with errors gets no portal and stays unprocessed.
                    if (!client.errors) client.CreateClient();
                }
                else if (pClient.encrytedSSN != client.encrytedSSN || (string.IsNullOrEmpty(pClient.email) && client.email.Length > 0))
                {
                    client.UpdateClient(pClient);
                    // Processed follows whether the update went through.
                    client.processed = client.clientUpdated;
                }
                else
                {
                    client.processed = true;
                }
            }
            try
            {
                new statusReport().ExportClientCreateReport();
            }
            catch (Exception ex)
            {
                Logger.Instance.Log("Exception:  " + ex.Message);
                return ExitCode.ErrorExportingReport;
            }
            return ExitCode.Success;
        }
    }
}
