/*
 * Builds HTML status reports from the client lists held on Globals.Instance and writes them to
 * disk or deletes them. Each of the three report kinds has a Delete and an Export method. Export
 * renders the whole page in memory, then writes it to Globals.Instance.OutputReportPath, or to a
 * fixed file under ReportsPath when that setting is empty. The page builders filter the lists with
 * LINQ and pass each filter to a section helper, which renders either a table or a "No ..." line.
 * The lists are read when Export runs, so they must be filled before then.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;

namespace SFP
{
    /// <summary>
    /// Holds no state beyond the three default paths, so a new instance can be created for each
    /// export.
    /// </summary>
    class statusReport
    {
        public statusReport() { }

        /// <summary>
        /// The default report paths are fixed when the instance is built, from ReportsPath plus a
        /// file name with no separator added. ReportsPath must therefore end in a directory
        /// separator, and later changes to ReportsPath do not reach an existing instance.
        /// </summary>
        private string _FileUploadReportName = Globals.Instance.ReportsPath + "FileUploadRPT.htm";
        private string _OrganizerReportName = Globals.Instance.ReportsPath + "OrganizerRPT.htm";
        private string _ClientCreateReportName = Globals.Instance.ReportsPath + "ClientCreateRPT.htm";

        /// <summary>
        /// Uses the same path choice as ExportClientCreateReport, so it removes the file that
        /// export writes. OutputReportPath must be non-null because Equals is called on it.
        /// </summary>
        public void DeleteClientCreateReport()
        {
            var filePath = (Globals.Instance.OutputReportPath.Equals(string.Empty)) ? _ClientCreateReportName : Globals.Instance.OutputReportPath;
            if (File.Exists(filePath))
            {
                File.Delete(filePath);
            }
        }

        public void ExportClientCreateReport()
        {
            try
            {
                // WriteAllText creates or overwrites the target file, so an earlier report at the
                // same path is replaced rather than appended to.
                File.WriteAllText(
                   (Globals.Instance.OutputReportPath.Equals(string.Empty)) ? _ClientCreateReportName : Globals.Instance.OutputReportPath
                    , ClientReport());
            }
            catch (Exception ex)
            {
                // Callers receive a new plain Exception that carries only the original message;
                // the original exception type and stack trace are not kept.
                throw new Exception(ex.Message);
            }
        }


        /// <summary>
        /// Renders the client-creation page from createClientList: a heading with the current local
        /// time in the current culture's format, then two sections. The stylesheet link is
        /// relative, so it resolves against the folder the report is written to.
        /// </summary>
        private string ClientReport()
        {

            StringBuilder reportText = new StringBuilder();

            reportText.AppendLine("<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">");
            reportText.AppendLine("<html xmlns=\"http://www.w3.org/1999/xhtml\">");
            reportText.AppendLine("<head>");
            reportText.AppendLine("<title></title>");
            reportText.AppendLine("<link rel=\"stylesheet\" href=\"../HELP/SFPREPORT.CSS\" type=\"text/css\" />");
            reportText.AppendLine("</head>");
            reportText.AppendLine("<body>");
            reportText.Append("<h1>Client Portal Creation Report - ").Append(System.DateTime.Now.ToString()).AppendLine("</h1>");
            //valid AND created clients  
            var filteredList = Globals.Instance.createClientList.AsQueryable().Where(n => n.clientCreated.Equals(true));
            // The two filters are independent, so a client that was created, processed and flagged
            // with errors is listed in both sections.
            reportText.Append(AppendClientCreateReportSection(filteredList, "Client Portals Created"));
            //processed clients with errors
            filteredList = Globals.Instance.createClientList.AsQueryable().Where(n => n.processed.Equals(true) && n.errors.Equals(true));
            reportText.Append(AppendClientCreateReportSection(filteredList, "Non-fatal Errors"));

            reportText.AppendLine("</body>");
            reportText.AppendLine("</html>");

            return reportText.ToString();
        }

        /// <summary>
        /// Counts the query and then enumerates it again, so the in-memory list is read twice.
        /// Field values are appended as they are, and a null value adds nothing to its cell.
        /// </summary>
        private string AppendClientCreateReportSection(IQueryable<ClientCreate> items, string title)
        {
            StringBuilder reportText = new StringBuilder();
            reportText.AppendLine("<div class=\"section\">");
            reportText.Append("<h2>").Append(title).AppendLine("</h2>");
            if (items.Count() > 0)
            {

                reportText.AppendLine("<table border=\"1\">");
                //Insert Header
                reportText.AppendLine("<thead>");
                reportText.AppendLine("<tr>");
                reportText.AppendLine("<th>First</th>");
                reportText.AppendLine("<th>Last</th>");
                reportText.AppendLine("<th>Email</th>");
                reportText.AppendLine("<th>Last 4 SSN</th>");
                reportText.AppendLine("<th>Client Portal Created</th>");
                reportText.AppendLine("<th>Message</th>");
                reportText.AppendLine("</tr>");
                reportText.AppendLine("</thead>");
                reportText.AppendLine("<tbody>");
                foreach (var i in items)
                {
                    reportText.AppendLine("<tr>");//Each row
                    reportText.Append("<td class=\"Name\">").Append(i.first).AppendLine("</td>");//TD NAME
                    reportText.Append("<td class=\"Name\">").Append(i.last).AppendLine("</td>");//TD NAME
                    reportText.Append("<td>").Append(i.email).AppendLine("</td>");
                    reportText.Append("<td>").Append(i.last4).AppendLine("</td>");
                    // Produces " <td class='Boolean'>yes</td>" for a created client and "
                    // <td>no</td>" otherwise, so only the yes cell gets the Boolean style.
                    reportText.Append(" <td").Append((i.clientCreated) ? " class='Boolean'>yes" : ">no").AppendLine("</td>");//TD Boolean
                    reportText.Append("<td class=\"Messages\">").Append(i.errorMsg).AppendLine("</td>");
                    reportText.AppendLine("</tr>");
                }
                reportText.AppendLine("</tbody>");
                reportText.AppendLine("</table>");
            }
            else
            {
                // The title is lowercased into the message, e.g. "Non-fatal Errors" gives "No
                // non-fatal errors".
                reportText.Append("<div class=\"Summary\">").Append("No ").Append(title.ToLower()).AppendLine("</div>");
            }
            reportText.AppendLine("</div>");

            return reportText.ToString();
        }

        /// <summary>
        /// Mirrors the path choice of ExportOrganizerReport. When OutputReportPath is set, all
        /// three Delete methods target that same file.
        /// </summary>
        public void DeleteOrganizerReport()
        {
            var filePath = (Globals.Instance.OutputReportPath.Equals(string.Empty)) ? _OrganizerReportName : Globals.Instance.OutputReportPath;
            if (File.Exists(filePath))
            {
                File.Delete(filePath);
            }
        }

        public void ExportOrganizerReport()
        {
            try
            {
                File.WriteAllText(
                   (Globals.Instance.OutputReportPath.Equals(string.Empty)) ? _OrganizerReportName : Globals.Instance.OutputReportPath
                    , OrganizerReport());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Renders four sections from fileUploadList, the same list the file upload report uses.
        /// The sections overlap: an entry with partiallyProcessed true and processed false meets
        /// both the first and second filters, and created or errored entries appear again in the
        /// last two.
        /// </summary>
        private string OrganizerReport()
        {

            StringBuilder reportText = new StringBuilder();

            reportText.AppendLine("<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">");
            reportText.AppendLine("<html xmlns=\"http://www.w3.org/1999/xhtml\">");
            reportText.AppendLine("<head>");
            reportText.AppendLine("<title></title>");
            reportText.AppendLine("<link rel=\"stylesheet\" href=\"../HELP/SFPREPORT.CSS\" type=\"text/css\" />");
            reportText.AppendLine("</head>");
            reportText.AppendLine("<body>");
            reportText.Append("<h1>Organizer Upload Report - ").Append(System.DateTime.Now.ToString()).AppendLine("</h1>");
            //processed or partially processed clients
            var filteredList = Globals.Instance.fileUploadList.AsQueryable().Where(n => n.processed.Equals(true) || n.partiallyProcessed.Equals(true) );
            reportText.Append(AppendReportSection(filteredList, "Files Successfully Uploaded"));
            //NOT processed
            filteredList = Globals.Instance.fileUploadList.AsQueryable().Where(n =>   n.processed.Equals(false));
            reportText.Append(AppendReportSection(filteredList, "Files not Uploaded"));
            //created client portals
            filteredList = Globals.Instance.fileUploadList.AsQueryable().Where(n => n.clientCreated);
            // Every entry falls into the first or the second section through its processed flag,
            // so created entries are always listed a second time here.
            reportText.Append(AppendReportSection(filteredList, "Client Portals Created"));
            //Errors
            filteredList = Globals.Instance.fileUploadList.AsQueryable().Where(n => n.errors);
            reportText.Append(AppendReportSection(filteredList, "Errors"));

            reportText.AppendLine("</body>");
            reportText.AppendLine("</html>");

            return reportText.ToString();
        }

        public void DeleteFileUploadReport()
        {
            var filePath = (Globals.Instance.OutputReportPath.Equals(string.Empty)) ? _FileUploadReportName : Globals.Instance.OutputReportPath;
            if (File.Exists(filePath))
            {
                File.Delete(filePath);
            }
        }

        /// <summary>
        /// Follows the same write rule as the other exports. Because an OutputReportPath value is
        /// shared across report kinds, whichever export writes last leaves its file there.
        /// </summary>
        public void ExportFileUploadReport()
        {
            try
            {
                File.WriteAllText(
                   (Globals.Instance.OutputReportPath.Equals(string.Empty)) ? _FileUploadReportName : Globals.Instance.OutputReportPath
                    , FileUploadReport());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }


        /// <summary>
        /// Lists every entry of fileUploadList, unfiltered, in one section, so entries repeated
        /// across organizer sections appear only once here.
        /// </summary>
        private string FileUploadReport(){

            StringBuilder reportText = new StringBuilder();

            reportText.AppendLine("<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">");
            reportText.AppendLine("<html xmlns=\"http://www.w3.org/1999/xhtml\">");
            reportText.AppendLine("<head>");
            reportText.AppendLine("<title></title>");
            reportText.AppendLine("<link rel=\"stylesheet\" href=\"../HELP/SFPREPORT.CSS\" type=\"text/css\" />");
            reportText.AppendLine("</head>");
            reportText.AppendLine("<body>");
            reportText.Append("<h1>File Upload Report - ").Append(System.DateTime.Now.ToString()).AppendLine("</h1>");
  
            reportText.Append(AppendReportSection(Globals.Instance.fileUploadList.AsQueryable(), "File Upload Details"));
    
            reportText.AppendLine("</body>");
            reportText.AppendLine("</html>");

            return reportText.ToString();

        }

        /// <summary>
        /// Renders one row per client. For each client it joins the file paths into three
        /// comma-separated lists (all files, uploaded and not uploaded), then writes the cells in
        /// header order.
        /// </summary>
        private string AppendReportSection(IQueryable<Client> items, string title)
        {
            StringBuilder reportText = new StringBuilder();
            reportText.AppendLine("<div class=\"section\">");
            reportText.Append("<h2>").Append(title).AppendLine("</h2>");
            if (items.Count() > 0)
            {
                //start table
                reportText.AppendLine("<table border=\"1\">");
                //Insert Header
                reportText.AppendLine("<thead>");
                reportText.AppendLine("<tr>");
                reportText.AppendLine("<th>First</th>");
                reportText.AppendLine("<th>Last</th>");
                reportText.AppendLine("<th>Email</th>");
                reportText.AppendLine("<th>Last 4 SSN</th>");
                reportText.AppendLine("<th>File List</th>");
                reportText.AppendLine("<th>Files Uploaded</th>");
                reportText.AppendLine("<th>Files Not Uploaded</th>");
                reportText.AppendLine("<th>Client Portal Created</th>");
                reportText.AppendLine("<th>Recipient Portal</th>");
                reportText.AppendLine("<th>Message</th>");
                reportText.AppendLine("</tr>");
                reportText.AppendLine("</thead>");
                reportText.AppendLine("<tbody>");
                foreach (var i in items)
                {
                    string paths = "";
                    string uploaded = "";
                    string notUploaded = "";
                    // i.files must not be null, or the loop throws. Each path lands in paths and
                    // in exactly one of uploaded or notUploaded; e.g. files a (uploaded) and b
                    // (not) give paths "a, b", uploaded "a" and notUploaded "b".
                    foreach (ClientFile f in i.files)
                    {
                        paths += f.filePath + ", ";
                        if (f.uploaded) { uploaded += f.filePath + ", "; }
                        else { notUploaded += f.filePath + ", "; }
  
                    }
                    // These checks are needed because a client with no files, or with all files on
                    // one side, leaves a list empty, and Substring with length -2 would throw.
                    if (!string.IsNullOrEmpty(paths))
                    {
                        paths = paths.Substring(0, paths.Length - 2);//remove ending comma and space
                    }
                    if (!string.IsNullOrEmpty(uploaded))
                    {
                        uploaded = uploaded.Substring(0, uploaded.Length - 2);//remove ending comma and space
                    }
                    if (!string.IsNullOrEmpty(notUploaded))
                    {
                        notUploaded = notUploaded.Substring(0, notUploaded.Length - 2);//remove ending comma and space
                    }
                    reportText.AppendLine("<tr>");//Each row
                    reportText.Append("<td class=\"Name\">").Append(i.first).AppendLine("</td>");//TD NAME
                    reportText.Append("<td class=\"Name\">").Append(i.last).AppendLine("</td>");//TD NAME
                    reportText.Append("<td>").Append(i.email).AppendLine("</td>");
                    reportText.Append("<td>").Append(i.last4).AppendLine("</td>");
                    reportText.Append("<td>").Append(paths).AppendLine("</td>");
                    reportText.Append("<td>").Append(uploaded).AppendLine("</td>");
                    reportText.Append("<td>").Append(notUploaded).AppendLine("</td>");
                    reportText.Append(" <td").Append((i.clientCreated) ? " class='Boolean'>yes" : ">no").AppendLine("</td>");//TD Boolean
                    // portalUploadedTo is appended unchanged, and a null value leaves the cell
                    // empty.
                    reportText.Append("<td>").Append(i.portalUploadedTo).AppendLine("</td>");
                    reportText.Append("<td class=\"Messages\">").Append(i.errorMsg).AppendLine("</td>");
                    reportText.AppendLine("</tr>");
                }
                reportText.AppendLine("</tbody>");
                reportText.AppendLine("</table>");//end table
            }
            else
            {
                // For example, the title "Files not Uploaded" gives "No files not uploaded".
                reportText.Append("<div class=\"Summary\">").Append("No ").Append(title.ToLower()).AppendLine("</div>");
            }
            reportText.AppendLine("</div>");

            return reportText.ToString();
        }
    }
}
