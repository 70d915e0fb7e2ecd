// Stand-in for the update server the patch manager (003 UnvPtchM, PTCHMGR2.EXE) calls over plain
// HTTP, at the site of its .config's UpdateSite and the paths of PtchMgr12.INI (ServerApp,
// ServerDir, ServerLog), all under /Updates/. State: <data folder>/Updates/accounts.txt, one
// "EFIN<tab>PWD[<tab>NOXMITS]" an account (PWD as PtchMgr12.INI holds it); the patch files in
// Updates/files, named <component:2><2 any><sequence:5>...RTP; the download log Updates/log.txt.
//   POST Updates/check  Efin=..&PWD=..&<component>=<last sequence held>[&XX=<missing patch name>]...
//        -> "<name size,name size,..." of the patches newer than held (and those named by XX),
//           "<" for none, "<INVALID" for an unknown login, "<NOXMITS" for an account without updates
//   GET  Updates/files/<name> -> the patch file
//   POST Updates/log    EFIN=..&FILENAME=.. -> appended to log.txt, "<OK"
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;

namespace ServiceStandIn
{
    public static class UpdateServer
    {
        static string Root => Path.Combine(Program.DataDir, "Updates");

        /// <summary>Answers a request under /Updates/; false for any other path.</summary>
        public static bool Answer(HttpListenerContext context)
        {
            var parts = context.Request.Url.AbsolutePath.Trim('/').Split('/');
            if (!parts[0].Equals("Updates", StringComparison.OrdinalIgnoreCase) || parts.Length < 2) return false;
            var req = context.Request;
            string text = null;
            byte[] bytes = null;
            switch (parts[1].ToLowerInvariant())
            {
                case "files":
                    var file = Path.Combine(Root, "files", Path.GetFileName(string.Join("/", parts.Skip(2))));
                    if (parts.Length < 3 || !File.Exists(file)) { context.Response.StatusCode = 404; return true; }
                    bytes = File.ReadAllBytes(file);
                    Console.WriteLine("Updates download {0}", Path.GetFileName(file));
                    break;
                case "check":
                    text = Check(Form(req));
                    Console.WriteLine("Updates check: {0}", text);
                    break;
                case "log":
                    var form = Form(req);
                    Directory.CreateDirectory(Root);
                    File.AppendAllText(Path.Combine(Root, "log.txt"), string.Format("{0:u}\t{1}\t{2}\n", DateTime.Now, Value(form, "EFIN"), Value(form, "FILENAME")));
                    text = "<OK";
                    break;
                default:
                    context.Response.StatusCode = 404;
                    return true;
            }
            bytes = bytes ?? Encoding.ASCII.GetBytes(text);
            context.Response.ContentType = text == null ? "application/octet-stream" : "text/plain";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            return true;
        }

        static List<KeyValuePair<string, string>> Form(HttpListenerRequest req)
        {
            string body;
            using (var reader = new StreamReader(req.InputStream, Encoding.ASCII)) body = reader.ReadToEnd();
            return body.Split('&').Where(p => p != "").Select(p => p.Split(new[] { '=' }, 2))
                .Select(kv => new KeyValuePair<string, string>(Decode(kv[0]), kv.Length > 1 ? Decode(kv[1]) : "")).ToList();
        }

        static string Decode(string s) => Uri.UnescapeDataString(s.Replace('+', ' '));

        static string Value(List<KeyValuePair<string, string>> form, string key) =>
            form.Where(kv => kv.Key.Equals(key, StringComparison.OrdinalIgnoreCase)).Select(kv => kv.Value).FirstOrDefault() ?? "";

        static string Check(List<KeyValuePair<string, string>> form)
        {
            var accounts = Path.Combine(Root, "accounts.txt");
            var account = (File.Exists(accounts) ? File.ReadAllLines(accounts) : new string[0])
                .Select(l => l.Split('\t')).FirstOrDefault(a => a.Length >= 2 && a[0] == Value(form, "Efin") && a[1] == Value(form, "PWD") && a[0] != "");
            if (account == null) return "<INVALID";
            if (account.Length > 2 && account[2] == "NOXMITS") return "<NOXMITS";
            var dir = Path.Combine(Root, "files");
            var patches = Directory.Exists(dir) ? Directory.GetFiles(dir, "*.RTP").Select(Path.GetFileName).ToList() : new List<string>();
            var wanted = new SortedSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (var kv in form)
            {
                if (kv.Key.Equals("XX", StringComparison.OrdinalIgnoreCase))
                {
                    wanted.UnionWith(patches.Where(p => p.Equals(kv.Value, StringComparison.OrdinalIgnoreCase)));
                    continue;
                }
                if (!int.TryParse(kv.Value, out var held) || kv.Key.Equals("Efin", StringComparison.OrdinalIgnoreCase)) continue;
                wanted.UnionWith(patches.Where(p => p.Length >= 9 && p.StartsWith(kv.Key, StringComparison.OrdinalIgnoreCase)
                    && int.TryParse(p.Substring(4, 5), out var seq) && seq > held));
            }
            return "<" + string.Join(",", wanted.Select(p => p + " " + new FileInfo(Path.Combine(dir, p)).Length));
        }
    }
}
