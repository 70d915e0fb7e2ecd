using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Xml.Linq;
using Xunit;

namespace SFP.Tests
{
    /// <summary>
    /// One run as the tax program makes it: the service stand-in on a free port with a fresh data
    /// folder, and SFP.exe installed as BELRITEC12\BIN\SFP.exe with its .config pointed at it.
    /// </summary>
    public sealed class SfpRun : IDisposable
    {
        public const string Key = "<CALLER_KEY>";
        static readonly string Out = AppDomain.CurrentDomain.BaseDirectory;
        public readonly string Root = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "sfp-" + Path.GetRandomFileName())).FullName;
        public readonly List<string> Dialogs = new List<string>();
        /// <summary>
        /// The port is picked once per run and used both in the copied config and on the service's
        /// command line.
        /// </summary>
        public readonly int Port = FreePort();
        Process service;

        public string App => Path.Combine(Root, "BELRITEC12");
        public string Reports => Path.Combine(App, "REPORTS");
        public string Portal => Path.Combine(Root, "data", "Portal");
        public string Domain => Path.Combine(Portal, "harbortax");

        /// <summary>Account 1001 (portal "harbortax", preparer jdoe) with the given clients; 1002 has no portal.</summary>
        public SfpRun(int spaceMB = 100, string clients = "", bool startService = true)
        {
            Directory.CreateDirectory(Portal);
            // Account 1002 has the domain '/NONE/', which makes it the account without a portal.
            // The clients string is placed inside account 1001 next to its one preparer.
            File.WriteAllText(Path.Combine(Portal, "accounts.xml"),
                "<Accounts><Account Number='1001' Domain='harbortax' SpaceMB='" + spaceMB + "' MaxFileKB='10240' ClientFolders='From Preparer,To Preparer'>" +
                "<Preparer Login='jdoe' Password='pw1001' Folder='From Preparer'/>" + clients + "</Account><Account Number='1002' Domain='/NONE/'/></Accounts>");
            foreach (var d in new[] { "BIN", "REPORTS", "DDM" }) Directory.CreateDirectory(Path.Combine(App, d));
            File.Copy(Path.Combine(Out, "SFP.exe"), Path.Combine(App, "BIN", "SFP.exe"));
            var config = XDocument.Load(Path.Combine(Out, "SFP.exe.config"));
            // Single throws unless the config has exactly one endpoint element.
            config.Descendants("endpoint").Single().SetAttributeValue("address", "http://127.0.0.1:" + Port + "/PortalService");
            config.Save(Path.Combine(App, "BIN", "SFP.exe.config"));
            var logins = new DDMPreparerXML(Path.Combine(App, "DDM", "SCODES.DAT"));
            logins.AddDDMPreparer(new DDMPreparer("Jane Doe", "jdoe", "pw1001", 1001));
            logins.SaveDDMPreparerList();
            if (startService) StartService();
        }

        static int FreePort()
        {
            // Binding to port 0 lets the system pick a free port. The listener is stopped at once
            // so the service can bind that port.
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        void StartService()
        {
            service = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(Out, "ServiceStandIn.exe") + "\" " + Port + " \"" + Path.Combine(Root, "data") + "\"")
            { UseShellExecute = false, RedirectStandardOutput = true });
            service.StandardOutput.ReadLine();
        }

        /// <summary>A file the input names, in the run's folder.</summary>
        public string Input(string name, string text)
        {
            var path = Path.Combine(Root, name);
            File.WriteAllText(path, text);
            return path;
        }

        /// <summary>
        /// Each file path becomes a File child element, and the email is the lowercased first name
        /// at example.com.
        /// </summary>
        public static string Client(string first, string last, string last4, string ssn, params string[] files) =>
            "<Client first='" + first + "' last='" + last + "' email='" + first.ToLower() + "@example.com' last4='" + last4 + "' encryptSSN='" + ssn + "' linkSSN=''>" +
            string.Concat(files.Select(f => "<File path='" + f + "'/>")) + "</Client>";

        public string UploadXml(params string[] clients) =>
            Input("upload.xml", "<Organizers><Preparer>Jane Doe</Preparer>" + string.Concat(clients) + "</Organizers>");

        /// <summary>Runs SFP.exe and answers each error box it shows with OK, keeping the box's title; the login dialog, once, with jdoe's login.</summary>
        public int Run(params string[] args)
        {
            // Each argument is wrapped in quotes so paths containing spaces, such as "no folder",
            // reach SFP.exe as one argument.
            var p = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(App, "BIN", "SFP.exe") + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
            { UseShellExecute = false, WorkingDirectory = Root });
            var until = DateTime.Now.AddSeconds(90);
            // Polls every 300 ms while the process runs and gives up after 90 seconds.
            while (!p.WaitForExit(300))
            {
                // The login dialog is answered only once: after its title is recorded, the filter
                // lets no further matches through. It types the login, a tab and the password,
                // then presses Return.
                foreach (var w in Xdotool("search --onlyvisible --name \"^Portal Login\"").Split('\n').Where(w => w.Trim().Length > 0 && !Dialogs.Contains("Portal Login")))
                {
                    Dialogs.Add("Portal Login");
                    Xdotool("windowfocus --sync " + w + " type --delay 20 \"jdoe\tpw1001\"");
                    Xdotool("key Return");
                }
                // Every visible error box is answered on each poll, but its title is recorded only
                // once.
                foreach (var w in Xdotool("search --name \"^Portal Error\"").Split('\n').Where(w => w.Trim().Length > 0))
                {
                    var title = Xdotool("getwindowname " + w).Trim();
                    if (!Dialogs.Contains(title)) Dialogs.Add(title);
                    Xdotool("windowfocus --sync " + w + " key Return");
                }
                // On timeout the process is killed so it cannot outlive the test.
                if (DateTime.Now > until) { p.Kill(); throw new TimeoutException("SFP.exe did not end"); }
            }
            return p.ExitCode;
        }

        static string Xdotool(string args)
        {
            var x = Process.Start(new ProcessStartInfo("xdotool", args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true });
            // Standard output is read to the end before WaitForExit, so a full output pipe cannot
            // block the child.
            var output = x.StandardOutput.ReadToEnd();
            x.WaitForExit();
            return output;
        }

        /// <summary>
        /// The first Account element is 1001, the one whose clients the tests inspect.
        /// </summary>
        public XElement Account => XDocument.Load(Path.Combine(Portal, "accounts.xml")).Root.Elements("Account").First();

        /// <summary>
        /// Uploaded files land in the client's "From Preparer" folder under the portal domain.
        /// </summary>
        public string PortalFile(string portal, string name) => Path.Combine(Domain, "Users", "Clients", portal, "From Preparer", name);

        public string Report(string name) => File.ReadAllText(Path.Combine(Reports, name));

        /// <summary>
        /// SFP.exe keeps work it could not finish in OrganizerXML.xml under REPORTS, and a run
        /// without an input path resumes from it.
        /// </summary>
        public string RetryFile => Path.Combine(Reports, "OrganizerXML.xml");

        public void Dispose()
        {
            // The service may already have exited, or may never have been started when
            // startService was false.
            if (service != null && !service.HasExited) service.Kill();
            try { Directory.Delete(Root, true); } catch (IOException) { }
        }
    }
}
