// Stand-in for the Portal service (PortalService, ASMX document/literal) that SFP.exe and both
// Document Managers call: ServiceEntry with a comma-separated list of services, UploadFile(B),
// UploadOrganizer, DownloadFile and DownloadFileA. It answers in the request's own namespace.
// State: <data folder>/Portal/accounts.xml, one <Account Number Domain SpaceMB MaxFileKB
// ExcludedExts ClientFolders> an account (Domain "/NONE/" for one without a portal), holding its
// <Preparer Login Password Folder/> logins and <Client ID First Last Email Last4 EncryptedSSN Login
// Portal/> portal clients; the files live in <data folder>/Portal/<Domain>/ under Users\Clients\<Portal>\,
// Public\ and Private\, and the space used is what is stored there.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml.Linq;

namespace ServiceStandIn
{
    public class PortalService : ISoapService
    {
        const long MB = 1024 * 1024;

        public string Name => "PortalService";

        static string Root => Path.Combine(Program.DataDir, "Portal");
        static string AccountsFile => Path.Combine(Root, "accounts.xml");

        public XElement Handle(string action, XElement request, HttpListenerRequest http)
        {
            var ns = request.Name.Namespace;
            var op = request.Name.LocalName;
            string Arg(string name) => (string)request.Elements().FirstOrDefault(e => e.Name.LocalName == name);
            var doc = File.Exists(AccountsFile) ? XDocument.Load(AccountsFile) : new XDocument(new XElement("Accounts"));
            switch (op)
            {
                case "ServiceEntry":
                    var info = ServiceEntry(doc, Arg("Data") ?? "", Arg("AcctNum") ?? "", Arg("Login") ?? "", Arg("Pwd") ?? "", Arg("ClientPortalLink") ?? "");
                    return Reply(ns, op, new XElement(ns + "ServiceEntryResult", info.ToString(SaveOptions.DisableFormatting)));
                case "UploadFile":
                case "UploadFileB":
                case "UploadOrganizer":
                    var bytes = Convert.FromBase64String(Arg("f") ?? "");
                    var result = Upload(doc, bytes, Arg("fileName") ?? "", Arg("DomainName") ?? "", Arg("FilePath") ?? "", Arg("LoginName") ?? "", Arg("Pwd") ?? "", Arg("sendEmail") == "true");
                    return Reply(ns, op, new XElement(ns + op + "Result", result));
                case "DownloadFile":
                case "DownloadFileA":
                    var error = Download(doc, Arg("DomainName") ?? "", Arg("LoginName") ?? "", Arg("Password") ?? "", Arg("FilePath") ?? "", Arg("FileName") ?? "", out var data);
                    var file = data == null ? null : Convert.ToBase64String(data);
                    return op == "DownloadFile"
                        ? Reply(ns, op, new XElement(ns + "DownloadFileResult", error ?? "OK"), file == null ? null : new XElement(ns + "fData", file))
                        : Reply(ns, op, file == null ? null : new XElement(ns + "DownloadFileAResult", file), new XElement(ns + "strRetError", error ?? ""));
                default:
                    throw new SoapFault("PortalService does not offer " + op);
            }
        }

        static XElement Reply(XNamespace ns, string op, params XElement[] parts) => new XElement(ns + op + "Response", parts);

        static XElement Account(XDocument doc, string number) =>
            doc.Root.Elements("Account").FirstOrDefault(a => (string)a.Attribute("Number") == number.Trim());

        static bool HasPortal(XElement account) => account != null && ((string)account.Attribute("Domain") ?? "/NONE/") != "/NONE/";

        static XElement Preparer(XElement account, string login, string pwd) => account?.Elements("Preparer")
            .FirstOrDefault(p => string.Equals((string)p.Attribute("Login"), login, StringComparison.OrdinalIgnoreCase) && (string)p.Attribute("Password") == pwd);

        static string DomainDir(XElement account) => Path.Combine(Root, (string)account.Attribute("Domain"));

        static List<string> Setting(XElement account, string name) =>
            ((string)account.Attribute(name) ?? "").Split(',').Select(s => s.Trim()).Where(s => s.Length > 0).ToList();

        /// <summary>The folder a portal path ("users\clients\Smith, John (1234)\From Preparer") names, matched
        /// in any case; null when it leaves the domain's folder.</summary>
        static string Resolve(XElement account, string portalPath)
        {
            var dir = DomainDir(account);
            foreach (var part in portalPath.Split('\\', '/').Where(p => p.Length > 0))
            {
                if (part == "." || part == "..") return null;
                var found = Directory.Exists(dir) ? Directory.GetDirectories(dir).FirstOrDefault(d => string.Equals(Path.GetFileName(d), part, StringComparison.OrdinalIgnoreCase)) : null;
                dir = found ?? Path.Combine(dir, part);
            }
            return dir;
        }

        /// <summary>The portal path of a folder or file below the domain's folder.</summary>
        static string PortalPath(XElement account, string path) =>
            path.Substring(DomainDir(account).Length).Trim(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, '\\');

        static long Used(XElement account) =>
            Directory.Exists(DomainDir(account)) ? Directory.GetFiles(DomainDir(account), "*", SearchOption.AllDirectories).Sum(f => new FileInfo(f).Length) : 0;

        static XElement Folders(XElement account, string element, string child, string top)
        {
            var list = new XElement(element);
            var dir = Resolve(account, top);
            if (dir != null && Directory.Exists(dir))
                foreach (var d in new[] { dir }.Concat(Directory.GetDirectories(dir, "*", SearchOption.AllDirectories).OrderBy(d => d, StringComparer.OrdinalIgnoreCase)))
                    list.Add(new XElement(child, new XAttribute("Path", PortalPath(account, d))));
            return list;
        }

        static XElement Files(XElement account, string folder)
        {
            var list = new XElement("DownloadFiles");
            var dir = Resolve(account, folder);
            if (dir != null && Directory.Exists(dir))
                foreach (var f in Directory.GetFiles(dir, "*", SearchOption.AllDirectories).OrderBy(f => f, StringComparer.OrdinalIgnoreCase))
                    list.Add(new XElement("File", new XAttribute("Path", PortalPath(account, f))));
            return list;
        }

        static XElement ClientInfo(XElement client) => new XElement("Client",
            new[] { "ID", "First", "Last", "Email", "Last4", "EncryptedSSN", "Login", "Portal" }.Select(a => new XAttribute(a, (string)client.Attribute(a) ?? "")));

        static XElement ServiceEntry(XDocument doc, string data, string acctNum, string login, string pwd, string link)
        {
            var account = Account(doc, acctNum);
            var preparer = Preparer(account, login, pwd);
            var info = new XElement("ServiceInfo");
            var changed = false;
            foreach (var service in data.Split(',').Select(s => s.Trim()).Where(s => s.Length > 0))
            {
                if (service == "DomainName")
                {
                    info.Add(new XElement("DomainName", new XElement("Domain", new XAttribute("Name", HasPortal(account) ? (string)account.Attribute("Domain") : "/NONE/"))));
                    continue;
                }
                if (service == "Authenticate")
                {
                    var status = account == null ? "Unknown account" : !HasPortal(account) ? "No portal" : preparer == null ? "Invalid login" : "OK";
                    info.Add(new XElement("Authorization", new XElement("Login", new XAttribute("PassFail", status == "OK" ? "True" : "False")),
                        new XElement("Status", new XAttribute("Status", status))));
                    continue;
                }
                if (!HasPortal(account))
                {
                    if (info.Element("Error") == null)
                        info.Add(new XElement("Error", new XAttribute("Message", "No portal found for account number " + acctNum + ".")));
                    continue;
                }
                var clients = account.Elements("Client").ToList();
                switch (service)
                {
                    case "PortalData":
                        long total = (long?)account.Attribute("SpaceMB") ?? 0, used = Used(account);
                        info.Add(new XElement("PortalData",
                            new XElement("PortalSize", new XAttribute("Total", total)),
                            new XElement("PortalUsed", new XAttribute("Used", (used + MB - 1) / MB)),
                            new XElement("PortalRemaining", new XAttribute("Remaining", Math.Max(0, total * MB - used) / MB)),
                            new XElement("MaxFileSize", new XAttribute("MaxFileSize", (long?)account.Attribute("MaxFileKB") ?? 0)),
                            preparer == null ? null : new XElement("PreparerFolder", new XAttribute("Folder", (string)preparer.Attribute("Folder") ?? ""))));
                        break;
                    case "ExcludedExts":
                        info.Add(new XElement("NotAllowedExts", Setting(account, "ExcludedExts").Select(x => new XElement("Type", new XAttribute("Extension", x)))));
                        break;
                    case "ClientList":
                        info.Add(new XElement("ClientList", new XAttribute("Path", "Users\\Clients"),
                            clients.Select(c => new XElement("Client", new XAttribute("Folder", (string)c.Attribute("Portal"))))));
                        break;
                    case "ClientInfoList":
                        info.Add(new XElement("ClientInfoList", clients.Select(ClientInfo)));
                        break;
                    case "UploadFolders":
                        // The folders of the client that ClientPortalLink names, below Users\Clients.
                        ClientFolders(account, link);
                        var folders = link.Trim('\\').Length == 0 ? new XElement("UploadFolders") : Folders(account, "UploadFolders", "UploadFolder", "Users\\Clients\\" + link.Trim('\\'));
                        foreach (var f in folders.Elements()) f.SetAttributeValue("Path", ((string)f.Attribute("Path")).Substring("Users\\Clients\\".Length));
                        info.Add(folders);
                        break;
                    case "PublicFolders":
                        info.Add(Folders(account, "PublicFolders", "Folder", "Public"));
                        break;
                    case "PrivateFolders":
                        info.Add(Folders(account, "PrivateFolders", "Folder", "Private"));
                        break;
                    case "ClientDownloadFiles":
                        info.Add(link.Trim('\\').Length == 0 ? new XElement("DownloadFiles") : Files(account, "Users\\Clients\\" + link));
                        break;
                    case "NonClientDownloadFiles":
                        var top = link.Split('\\', '/').FirstOrDefault(p => p.Length > 0) ?? "";
                        info.Add(top.Equals("Public", StringComparison.OrdinalIgnoreCase) || top.Equals("Private", StringComparison.OrdinalIgnoreCase)
                            ? Files(account, link) : new XElement("DownloadFiles"));
                        break;
                    case "CreateClient":
                    case "CreateClientA":
                        info.Add(new XElement("CreateClient", new XElement("Return", CreateClient(account, service == "CreateClientA", login, pwd, link))));
                        changed = true;
                        break;
                    case "UpdateClient":
                        var fields = pwd.Split('|');
                        var client = clients.FirstOrDefault(c => (string)c.Attribute("ID") == fields[0].Trim());
                        if (client != null && fields.Length >= 3)
                        {
                            if (fields[1].Trim().Length > 0) client.SetAttributeValue("Email", fields[1].Trim());
                            client.SetAttributeValue("EncryptedSSN", fields[2].Trim());
                            changed = true;
                        }
                        info.Add(new XElement("UpdateClient", new XElement("Return", client == null ? "Client not found" : fields.Length < 3 ? "Invalid client data" : "True")));
                        break;
                    default:
                        info.Add(new XElement("Error", new XAttribute("Message", "Unknown service " + service)));
                        break;
                }
            }
            if (changed)
                doc.Save(AccountsFile);
            return info;
        }

        /// <summary>CreateClientA sends "first|last|last4|email|encrypted SSN" and the creating preparer as
        /// login; CreateClient sends that preparer's login in place of the SSN.</summary>
        static string CreateClient(XElement account, bool withSSN, string login, string data, string portal)
        {
            var f = data.Split('|').Select(s => s.Trim()).ToArray();
            if (f.Length < 4 || f[0].Length == 0 || f[1].Length == 0)
                return "The client's first and last name are required.";
            if (portal.Trim().Length == 0)
                portal = f[1] + ", " + f[0] + " (" + f[2] + ")";
            portal = portal.Trim();
            if (portal.Contains("\\") || portal.Contains("/") || portal.Contains(".."))
                return "Invalid portal name.";
            var clients = account.Elements("Client").ToList();
            if (clients.Any(c => string.Equals((string)c.Attribute("Portal"), portal, StringComparison.OrdinalIgnoreCase)))
                return "Exists";
            var baseLogin = f[3].Length > 0 ? f[3] : (f[0] + f[1]).Replace(" ", "").ToLowerInvariant();
            var clientLogin = baseLogin;
            for (var n = 2; clients.Any(c => string.Equals((string)c.Attribute("Login"), clientLogin, StringComparison.OrdinalIgnoreCase)); n++)
                clientLogin = baseLogin + n;
            var id = clients.Select(c => (int?)c.Attribute("ID") ?? 0).DefaultIfEmpty(0).Max() + 1;
            account.Add(new XElement("Client", new XAttribute("ID", id), new XAttribute("First", f[0]), new XAttribute("Last", f[1]),
                new XAttribute("Email", f[3]), new XAttribute("Last4", f[2]), new XAttribute("EncryptedSSN", withSSN && f.Length > 4 ? f[4] : ""),
                new XAttribute("Login", clientLogin), new XAttribute("Portal", portal),
                new XAttribute("CreatedBy", withSSN ? login : f.Length > 4 ? f[4] : "")));
            ClientFolders(account, portal);
            return "True";
        }

        /// <summary>Makes the folder of a portal client that the account holds and its standard folders.</summary>
        static void ClientFolders(XElement account, string portal)
        {
            var client = account.Elements("Client").FirstOrDefault(c => string.Equals((string)c.Attribute("Portal"), portal.Trim(), StringComparison.OrdinalIgnoreCase));
            if (client == null)
                return;
            var dir = Resolve(account, "Users\\Clients\\" + (string)client.Attribute("Portal"));
            Directory.CreateDirectory(dir);
            foreach (var sub in Setting(account, "ClientFolders"))
                if (Resolve(account, PortalPath(account, dir) + "\\" + sub) is string d && !Directory.Exists(d))
                    Directory.CreateDirectory(d);
        }

        static XElement Domain(XDocument doc, string domain) => doc.Root.Elements("Account")
            .FirstOrDefault(a => HasPortal(a) && string.Equals((string)a.Attribute("Domain"), domain.Trim(), StringComparison.OrdinalIgnoreCase));

        static string Upload(XDocument doc, byte[] bytes, string fileName, string domain, string folder, string login, string pwd, bool sendEmail)
        {
            var account = Domain(doc, domain);
            if (account == null)
                return "Unknown portal " + domain;
            if (Preparer(account, login, pwd) == null)
                return "Login failed";
            var parts = folder.Split('\\', '/').Where(p => p.Length > 0).ToArray();
            if (parts.Length > 2 && parts[0].Equals("Users", StringComparison.OrdinalIgnoreCase) && parts[1].Equals("Clients", StringComparison.OrdinalIgnoreCase))
                ClientFolders(account, parts[2]);
            var dir = Resolve(account, folder);
            if (dir == null || !Directory.Exists(dir))
                return "Folder not found: " + folder;
            if (fileName.Length == 0 || fileName != Path.GetFileName(fileName))
                return "Invalid file name: " + fileName;
            var max = (long?)account.Attribute("MaxFileKB") ?? 0;
            if (max > 0 && bytes.Length > max * 1024)
                return "The file exceeds the largest file size of the portal.";
            if (Used(account) + bytes.Length > ((long?)account.Attribute("SpaceMB") ?? 0) * MB)
                return "Not enough space remaining in the portal.";
            File.WriteAllBytes(Path.Combine(dir, fileName), bytes);
            var path = PortalPath(account, dir);
            var client = path.StartsWith("Users\\Clients\\", StringComparison.OrdinalIgnoreCase)
                ? account.Elements("Client").FirstOrDefault(c => string.Equals((string)c.Attribute("Portal"), path.Split('\\')[2], StringComparison.OrdinalIgnoreCase))
                : null;
            if (sendEmail && client != null)
            {
                var email = (string)client.Attribute("Email") ?? "";
                if (email.Length == 0)
                    return "Email Error: Value cannot be null.\r\nParameter name: address";
                File.AppendAllText(Path.Combine(Root, "notifications.txt"), DateTime.Now.ToString("s") + " to " + email + ": " + fileName + " in " + path + Environment.NewLine);
            }
            return "OK";
        }

        static string Download(XDocument doc, string domain, string login, string pwd, string folder, string fileName, out byte[] data)
        {
            data = null;
            var account = Domain(doc, domain);
            if (account == null)
                return "Unknown portal " + domain;
            if (Preparer(account, login, pwd) == null)
                return "Login failed";
            var dir = Resolve(account, folder);
            var file = dir == null || !Directory.Exists(dir) || fileName != Path.GetFileName(fileName) ? null
                : Directory.GetFiles(dir).FirstOrDefault(f => string.Equals(Path.GetFileName(f), fileName, StringComparison.OrdinalIgnoreCase));
            if (file == null)
                return "File not found: " + folder + fileName;
            data = File.ReadAllBytes(file);
            return null;
        }
    }
}
