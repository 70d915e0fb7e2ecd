// Stand-in for the SOAP services the suite calls (the Portal service, DorteMex PrimaryServices and
// GWAuthorize): one program that listens on 127.0.0.1 and keeps its state in a data folder.
// Start: mono ServiceStandIn.exe [port] [data folder]; the defaults are 8731 and ServiceData beside
// the program. Each service answers under its own path: /<Name> as ISoapService.Name gives it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace ServiceStandIn
{
    /// <summary>One service: answers the body element of a request with the body element of its reply.</summary>
    public interface ISoapService
    {
        string Name { get; }
        XElement Handle(string action, XElement request, HttpListenerRequest http);
    }

    /// <summary>A SOAP fault with this text is sent back instead of a reply.</summary>
    public class SoapFault : Exception
    {
        public SoapFault(string message) : base(message) { }
    }

    /// <summary>Answered with 401 and a Basic challenge, so the client sends its login.</summary>
    public class LoginRequired : Exception
    {
        public LoginRequired() : base("A login is required.") { }
    }

    public static class Program
    {
        public static string DataDir { get; private set; }

        static readonly XNamespace Soap11 = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Soap12 = "http://www.w3.org/2003/05/soap-envelope";

        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8731;
            DataDir = Path.GetFullPath(args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServiceData"));
            Directory.CreateDirectory(DataDir);
            var services = typeof(Program).Assembly.GetTypes()
                .Where(t => typeof(ISoapService).IsAssignableFrom(t) && !t.IsInterface && !t.IsAbstract)
                .Select(t => (ISoapService)Activator.CreateInstance(t))
                .ToDictionary(s => s.Name, StringComparer.OrdinalIgnoreCase);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Listening on http://127.0.0.1:{0}/ ({1}), data in {2}", port, string.Join(", ", services.Keys), DataDir);
            while (true)
            {
                var context = listener.GetContext();
                // Each call on its own thread: one whose body is slow to come holds up no other.
                System.Threading.ThreadPool.QueueUserWorkItem(_ =>
                {
                    try { Answer(context, services); }
                    catch (Exception ex) { Console.Error.WriteLine(ex); }
                    finally { context.Response.Close(); }
                });
            }
        }

        static void Answer(HttpListenerContext context, Dictionary<string, ISoapService> services)
        {
            var req = context.Request;
            // Every answer closes its connection: Mono's client would reuse one that HttpListener has dropped.
            context.Response.KeepAlive = false;
            if (UpdateServer.Answer(context)) return; // the patch manager's update server: plain HTTP, not SOAP
            var name = req.Url.AbsolutePath.Trim('/').Split('/').LastOrDefault() ?? "";
            if (!services.TryGetValue(name, out var service))
            {
                context.Response.StatusCode = 404;
                return;
            }
            XDocument doc;
            using (var reader = new StreamReader(req.InputStream, req.ContentEncoding))
                doc = XDocument.Parse(reader.ReadToEnd());
            var env = doc.Root.Name.Namespace;
            var body = doc.Root.Element(env + "Body").Elements().First();
            var action = (req.Headers["SOAPAction"] ?? "").Trim('"');
            if (action == "" && req.ContentType != null)
            {
                var part = req.ContentType.Split(';').Select(p => p.Trim()).FirstOrDefault(p => p.StartsWith("action="));
                if (part != null) action = part.Substring(7).Trim('"');
            }
            XElement reply;
            try
            {
                reply = service.Handle(action, body, req);
                Console.WriteLine("{0} {1}", name, action);
            }
            catch (LoginRequired)
            {
                context.Response.StatusCode = 401;
                context.Response.AddHeader("WWW-Authenticate", "Basic realm=\"" + name + "\"");
                context.Response.KeepAlive = false;
                context.Response.ContentLength64 = 0;
                return;
            }
            catch (Exception ex)
            {
                Console.WriteLine("{0} {1}: fault {2}", name, action, ex.Message);
                context.Response.StatusCode = 500;
                reply = env == Soap12
                    ? new XElement(env + "Fault", new XElement(env + "Code", new XElement(env + "Value", "soap:Receiver")),
                        new XElement(env + "Reason", new XElement(env + "Text", new XAttribute(XNamespace.Xml + "lang", "en"), ex.Message)))
                    : new XElement(env + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", ex.Message));
            }
            var answer = new XDocument(new XElement(env + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", env), new XElement(env + "Body", reply)));
            var bytes = new UTF8Encoding(false).GetBytes(answer.Declaration + answer.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = (env == Soap12 ? "application/soap+xml" : "text/xml") + "; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }
    }
}
