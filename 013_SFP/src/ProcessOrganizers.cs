using System;
using System.Linq;
using SFP.classes;
using ZALNETEC;

namespace SFP
{
    /// <summary>Batch 1: uploads each client's organizers and writes OrganizerRPT.htm.</summary>
    public static class ProcessOrganizers
    {
        public static ExitCode Execute()
        {
            return UploadBatch.Run(SFPFileType.Organizer, report => report.ExportOrganizerReport());
        }
    }

    /// <summary>
    /// Walks the clients of the upload input: finds the client's portal (by linked or own SSN, else
    /// by name), creates it, or gives it the client's SSN and email, uploads the client's files to
    /// its folder, then keeps what was not processed in the retry list and writes the report.
    /// </summary>
    internal static class UploadBatch
    {
        internal static ExitCode Run(SFPFileType type, Action<statusReport> export)
        {
            ExitCode result = ExitCode.Success;
            Utility.CallGetPortalClients();
            CurrentPortalData.Instance.clientList = PortalXML.Instance.GetClientList(true);
            foreach (Client client in Globals.Instance.fileUploadList)
            {
                PortalClient pClient = client.FindClient(true);
                if (pClient == null && !client.errors)
                {
                    if (Globals.Instance.CreatePortal)
                    {
                        client.CreateClient();
                        if (client.clientCreated) pClient = client.FindClient(false);
                    }
                    else
                    {
                        client.errors = true; client.errorMsg += " No client portal found.";
                    }
                }
                else if (pClient != null && (string.IsNullOrEmpty(pClient.encrytedSSN)
                    || (string.IsNullOrEmpty(pClient.email) && client.email.Length > 0 && pClient.encrytedSSN == client.encryptedSSN)))
                {
                    client.UpdateClient(pClient);
                }
                if (pClient == null) continue;

                ExitCode upload = client.UploadFiles(pClient, type);
                client.partiallyProcessed = !client.processed && client.files.Any(f => f.uploaded);
                if (client.files.Any(f => !f.fileExists())) result = ExitCode.UploadFileDoesNotExist;
                if (upload == ExitCode.InsufficientPortalSpace)
                {
                    client.errors = true; client.errorMsg += " Not enough space remaining in the portal.";
                    result = upload;
                    break;
                }
            }
            Globals.Instance.SaveUnproccessedToFile();
            try
            {
                export(new statusReport());
            }
            catch (Exception ex)
            {
                Logger.Instance.Log("Exception:  " + ex.Message);
                return ExitCode.ErrorExportingReport;
            }
            return result;
        }
    }
}
