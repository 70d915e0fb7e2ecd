// Stand-in for the DorteMex document-processing service (PrimaryServices) that DorteMex submits
// jobs to. State per service login in <data folder>/PrimaryServices/<login>/:
//   tokens          the number of tokens the account has bought (none when missing: unpaid); only
//                   the account's own purchase, i.e. writing this file, gives tokens
//   jobs/<id>/      a stored job: job.xml (the job as submitted, its status and times), the
//                   documents as received, and result.zip once the job has been processed
// submitJob stores a job if its cost (ORGANIZE 1, ORGANIZE_TRADES 2, POPULATE 2, POPULATE_TRADES 3,
// ORGANIZE_LITE 0 tokens) is within the balance, and answers error 308 for a client that already
// has a job. A stored job is processed at the next getJobStatus: its result bundle holds the
// documents it received, an XML that lists them (all but trades-only jobs) and, for trades jobs, a
// TradeSheet.xls that lists them; the job is then Completed and its cost spent.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace ServiceStandIn
{
    public class PrimaryServices : ISoapService
    {
        public string Name => "PrimaryServices";

        static readonly Dictionary<string, int> Cost = new Dictionary<string, int>
        {
            { "ORGANIZE", 1 }, { "ORGANIZE_TRADES", 2 }, { "POPULATE", 2 }, { "POPULATE_TRADES", 3 }, { "ORGANIZE_LITE", 0 }
        };

        XNamespace ns;

        public XElement Handle(string action, XElement request, HttpListenerRequest http)
        {
            ns = request.Name.Namespace;
            var home = Home(http);
            var op = request.Name.LocalName;
            lock (typeof(PrimaryServices))
            {
                switch (op)
                {
                    case "submitJob": return SubmitJob(home, request);
                    case "getJobStatus": return Reply(op, GetJobStatus(home, Child(request, "jobQueryCriteria")));
                    case "downloadResult": return DownloadResult(home, (string)Child(Child(request, "job"), "id"));
                    case "getTokenInfo": return Reply(op, new[] { new XElement("tokenInventory", Inventory(home).Select(t => new XElement(t.Key, t.Value))) });
                    case "echo": return new XElement(ns + "echoResponse", new XElement("return", (string)Child(request, "words")));
                    default: throw new SoapFault("PrimaryServices stand-in does not offer " + op);
                }
            }
        }

        // The service login comes with the call as HTTP Basic credentials: a service login and password
        // of GWAuthorize's accounts (<data folder>/GWAuthorize/accounts.txt); others get 401.
        static string Home(HttpListenerRequest http)
        {
            var auth = http.Headers["Authorization"] ?? "";
            if (!auth.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase))
                throw new LoginRequired();
            var credentials = Encoding.UTF8.GetString(Convert.FromBase64String(auth.Substring(6).Trim())).Split(new[] { ':' }, 2);
            var login = credentials[0];
            if (login == "" || login.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || login.StartsWith("."))
                throw new SoapFault("The service login is not valid.");
            var accounts = Path.Combine(Program.DataDir, "GWAuthorize", "accounts.txt");
            if (!File.Exists(accounts) || !File.ReadAllLines(accounts).Select(l => l.Split('|'))
                    .Any(f => f.Length >= 4 && f[2] == login && f[3] == (credentials.Length > 1 ? credentials[1] : "")))
                throw new LoginRequired();
            return Directory.CreateDirectory(Path.Combine(Program.DataDir, "PrimaryServices", login)).FullName;
        }

        static XElement Child(XElement e, string name) => e?.Elements().FirstOrDefault(c => c.Name.LocalName == name);

        XElement Reply(string op, IEnumerable<XElement> content, int errorCode = 0, string summary = null, string details = null)
        {
            return new XElement(ns + (op + "Response"), new XElement("return",
                new XElement("error", errorCode != 0), new XElement("errorCode", errorCode),
                new XElement("errorSummary", summary ?? ""), new XElement("errorDetails", details ?? ""), content));
        }

        XElement Error(string op, int code, string summary, string details) => Reply(op, null, code, summary, details);

        static IEnumerable<XElement> Jobs(string home)
        {
            var dir = Path.Combine(home, "jobs");
            if (!Directory.Exists(dir)) return Enumerable.Empty<XElement>();
            return Directory.GetDirectories(dir).Select(d => XElement.Load(Path.Combine(d, "job.xml")))
                .OrderBy(j => int.Parse((string)j.Element("id")));
        }

        static Dictionary<string, int> Inventory(string home)
        {
            var file = Path.Combine(home, "tokens");
            int bought = File.Exists(file) && int.TryParse(File.ReadAllText(file).Trim(), out var b) ? b : 0;
            var jobs = Jobs(home).ToList();
            int spent = jobs.Where(j => (string)j.Element("status") != "Submitted").Sum(j => (int)j.Element("tokensUsed"));
            int onHold = jobs.Where(j => (string)j.Element("status") == "Submitted").Sum(j => (int)j.Element("tokensUsed"));
            return new Dictionary<string, int> { { "balance", bought - spent - onHold }, { "bought", bought }, { "spent", spent }, { "onHold", onHold } };
        }

        XElement SubmitJob(string home, XElement request)
        {
            var job = Child(request, "job");
            var clientId = (string)Child(job, "clientId") ?? "";
            var type = (string)Child(job, "type") ?? "";
            if (!Cost.TryGetValue(type, out var cost))
                return Error("submitJob", 301, "Unknown job type", "The job type '" + type + "' is not offered.");
            if (Jobs(home).Any(j => string.Equals((string)j.Element("clientId"), clientId, StringComparison.OrdinalIgnoreCase)))
                return Error("submitJob", 308, "Job already submitted", "A job for client " + clientId + " has already been submitted.");
            var docs = request.Elements().Where(e => e.Name.LocalName == "attachedFiles").ToList();
            if (docs.Count == 0)
                return Error("submitJob", 302, "No documents", "The job has no documents.");
            int balance = Inventory(home)["balance"];
            if (cost > balance)
                return Error("submitJob", 402, "Not enough tokens", "The job needs " + cost + " tokens; the account has " + balance + ".");
            var jobsDir = Directory.CreateDirectory(Path.Combine(home, "jobs")).FullName;
            int id = Directory.GetDirectories(jobsDir).Select(d => int.TryParse(Path.GetFileName(d), out var n) ? n : 0).DefaultIfEmpty(1000).Max() + 1;
            var dir = Directory.CreateDirectory(Path.Combine(jobsDir, id.ToString())).FullName;
            var received = new XElement("documents");
            foreach (var doc in docs)
            {
                var name = Path.GetFileName((string)Child(doc, "id") ?? "document");
                var bytes = Convert.FromBase64String((string)Child(doc, "document") ?? "");
                File.WriteAllBytes(Path.Combine(dir, name), bytes);
                received.Add(new XElement("document", new XAttribute("name", name), new XAttribute("bytes", bytes.Length)));
            }
            var pref = Child(request, "preferenceTemplate");
            var stored = new XElement("job",
                new XElement("id", id), new XElement("clientId", clientId),
                new XElement("clientName", (string)Child(job, "clientName") ?? ""), new XElement("firmName", (string)Child(job, "firmName") ?? ""),
                new XElement("type", type), new XElement("status", "Submitted"),
                new XElement("submittedTime", DateTime.Now), new XElement("completedTime", DateTime.MinValue),
                new XElement("tokensUsed", cost), new XElement("email", (string)Child(pref, "email") ?? ""), received);
            stored.Save(Path.Combine(dir, "job.xml"));
            return Reply("submitJob", new[] { JobOut(stored) });
        }

        static XElement JobOut(XElement j) => new XElement("job",
            new[] { "id", "clientId", "clientName", "firmName", "type", "status", "submittedTime", "completedTime" }.Select(n => new XElement(n, (string)j.Element(n))));

        IEnumerable<XElement> GetJobStatus(string home, XElement criteria)
        {
            var jobId = (string)Child(criteria, "jobId");
            var clientId = (string)Child(criteria, "clientId");
            var found = new List<XElement>();
            foreach (var j in Jobs(home).ToList())
            {
                if (!string.IsNullOrEmpty(jobId) && (string)j.Element("id") != jobId.Trim()) continue;
                if (!string.IsNullOrEmpty(clientId) && !string.Equals((string)j.Element("clientId"), clientId, StringComparison.OrdinalIgnoreCase)) continue;
                if ((string)j.Element("status") == "Submitted") Process(home, j);
                found.Add(new XElement("jobs", JobOut(j).Elements()));
            }
            return found;
        }

        // Makes the job's result bundle from what it received and marks it Completed.
        static void Process(string home, XElement j)
        {
            var dir = Path.Combine(home, "jobs", (string)j.Element("id"));
            var type = (string)j.Element("type");
            var docs = j.Element("documents").Elements().Select(d => (string)d.Attribute("name")).ToList();
            var listed = new List<KeyValuePair<string, long>>();
            using (var zip = new ZipArchive(File.Create(Path.Combine(dir, "result.zip")), ZipArchiveMode.Create))
            {
                void Add(string name, byte[] data)
                {
                    using (var to = zip.CreateEntry(name).Open()) to.Write(data, 0, data.Length);
                    listed.Add(new KeyValuePair<string, long>(name, data.Length));
                }
                // The submitted documents are zips of the client's files: their files come back.
                foreach (var name in docs)
                {
                    var path = Path.Combine(dir, name);
                    try
                    {
                        using (var inner = ZipFile.OpenRead(path))
                            foreach (var e in inner.Entries.Where(e => e.Name != ""))
                                using (var from = e.Open()) using (var mem = new MemoryStream()) { from.CopyTo(mem); Add(e.Name, mem.ToArray()); }
                    }
                    catch (InvalidDataException) { Add(name, File.ReadAllBytes(path)); }
                }
                var received = listed.ToList();
                if (type != "ORGANIZE_TRADES")
                {
                    var xml = new XElement("dortemexResult", new XAttribute("job", (string)j.Element("id")),
                        new XAttribute("clientId", (string)j.Element("clientId")), new XAttribute("type", type),
                        received.Select(d => new XElement("received", new XAttribute("name", d.Key), new XAttribute("bytes", d.Value))));
                    var x = new MemoryStream();
                    xml.Save(x);
                    Add((string)j.Element("id") + ".xml", x.ToArray());
                }
                if (type.EndsWith("_TRADES"))
                {
                    var rows = new List<string[]> { new[] { "Document", "Bytes", "Client ID" } };
                    rows.AddRange(received.Select(d => new[] { d.Key, d.Value.ToString(), (string)j.Element("clientId") }));
                    Add("TradeSheet.xls", Xls("Trades", rows));
                }
            }
            j.Element("status").Value = "Completed";
            j.Element("completedTime").Value = XmlDate(DateTime.Now);
            j.Save(Path.Combine(dir, "job.xml"));
        }

        static string XmlDate(DateTime d) => new XElement("d", d).Value;

        XElement DownloadResult(string home, string id)
        {
            var j = Jobs(home).FirstOrDefault(x => (string)x.Element("id") == (id ?? "").Trim());
            if (j == null || (string)j.Element("status") != "Completed")
                return Error("downloadResult", 404, "No result", "Job " + id + " has no result to download.");
            var bundle = File.ReadAllBytes(Path.Combine(home, "jobs", (string)j.Element("id"), "result.zip"));
            return Reply("downloadResult", new[] { new XElement("completedJob", new XElement("id", (string)j.Element("id")), new XElement("clientId", (string)j.Element("clientId")),
                new XElement("document", Convert.ToBase64String(bundle)), new XElement("tokensUsed", (string)j.Element("tokensUsed"))) });
        }

        // A one-sheet Excel 97 (BIFF8) workbook of text cells in a compound file, as Excel writes .xls.
        static byte[] Xls(string sheet, List<string[]> rows)
        {
            var globals = new MemoryStream();
            var bw = new BinaryWriter(globals);
            void Rec(BinaryWriter w, ushort type, byte[] data) { w.Write(type); w.Write((ushort)data.Length); w.Write(data); }
            byte[] Bof(ushort dt) => new byte[] { 0, 6, (byte)dt, (byte)(dt >> 8), 0xBB, 0x0D, 0xCC, 0x07, 0, 0, 0, 0, 6, 0, 0, 0 };
            Rec(bw, 0x0809, Bof(0x0005));
            Rec(bw, 0x0042, new byte[] { 0xB0, 0x04 });
            var nameBytes = Encoding.Unicode.GetBytes(sheet);
            var bound = new byte[8 + nameBytes.Length];
            bound[6] = (byte)sheet.Length; bound[7] = 1;
            nameBytes.CopyTo(bound, 8);
            long boundPos = globals.Position;
            Rec(bw, 0x0085, bound);
            Rec(bw, 0x000A, new byte[0]);
            bw.Flush();
            BitConverter.GetBytes((int)globals.Length).CopyTo(globals.GetBuffer(), (int)boundPos + 4);
            int cols = rows.Max(r => r.Length);
            Rec(bw, 0x0809, Bof(0x0010));
            var dim = new byte[14];
            BitConverter.GetBytes(rows.Count).CopyTo(dim, 4);
            BitConverter.GetBytes((ushort)cols).CopyTo(dim, 10);
            Rec(bw, 0x0200, dim);
            for (int r = 0; r < rows.Count; r++)
                for (int c = 0; c < rows[r].Length; c++)
                {
                    var text = Encoding.Unicode.GetBytes(rows[r][c]);
                    var cell = new byte[9 + text.Length];
                    BitConverter.GetBytes((ushort)r).CopyTo(cell, 0);
                    BitConverter.GetBytes((ushort)c).CopyTo(cell, 2);
                    BitConverter.GetBytes((ushort)rows[r][c].Length).CopyTo(cell, 6);
                    cell[8] = 1;
                    text.CopyTo(cell, 9);
                    Rec(bw, 0x0204, cell);
                }
            Rec(bw, 0x000A, new byte[0]);
            bw.Flush();
            // The compound file: the Workbook stream (at least 4096 bytes, so not in the mini
            // stream) in sectors 0..n-1, the directory in sector n and the FAT in sector n+1.
            var stream = globals.ToArray();
            int size = Math.Max(4096, stream.Length);
            int n = (size + 511) / 512;
            var file = new byte[512 * (n + 3)];
            var h = new BinaryWriter(new MemoryStream(file));
            h.Write(new byte[] { 0xD0, 0xCF, 0x11, 0xE0, 0xA1, 0xB1, 0x1A, 0xE1 }); h.Write(new byte[16]);
            h.Write((ushort)0x3E); h.Write((ushort)3); h.Write((ushort)0xFFFE); h.Write((ushort)9); h.Write((ushort)6); h.Write(new byte[6]);
            h.Write(0); h.Write(1); h.Write(n); h.Write(0); h.Write(4096); h.Write(-2); h.Write(0); h.Write(-2); h.Write(0);
            h.Write(n + 1);
            for (int i = 1; i < 109; i++) h.Write(-1);
            Array.Copy(stream, 0, file, 512, stream.Length);
            void Entry(int index, string name, byte type, int child, int start, int length)
            {
                var e = new BinaryWriter(new MemoryStream(file, 512 * (n + 1) + index * 128, 128));
                var nb = Encoding.Unicode.GetBytes(name);
                e.Write(nb); e.Write(new byte[64 - nb.Length]);
                e.Write((ushort)(name == "" ? 0 : nb.Length + 2)); e.Write(type); e.Write((byte)1);
                e.Write(-1); e.Write(-1); e.Write(child); e.Write(new byte[16 + 4 + 16]); e.Write(start); e.Write(length); e.Write(0);
            }
            Entry(0, "Root Entry", 5, 1, -2, 0);
            Entry(1, "Workbook", 2, -1, 0, size);
            Entry(2, "", 0, -1, 0, 0);
            Entry(3, "", 0, -1, 0, 0);
            var fat = new BinaryWriter(new MemoryStream(file, 512 * (n + 2), 512));
            for (int i = 0; i < n - 1; i++) fat.Write(i + 1);
            fat.Write(-2); fat.Write(-2); fat.Write(-3);
            for (int i = n + 2; i < 128; i++) fat.Write(-1);
            return file;
        }
    }
}
