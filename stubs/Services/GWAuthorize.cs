// Stand-in for the DorteMex authorisation service (GWAuthorize): GetGWAuthData(account, password,
// format) answers the DorteMex service login of an account that its data holds with that password.
// Accounts: <data folder>/GWAuthorize/accounts.txt, one "account|password|service login|service
// password|Org Lite (0 or 1)" line an account.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml.Linq;

namespace ServiceStandIn
{
    public class GWAuthorize : ISoapService
    {
        static readonly XNamespace A = "http://schemas.datacontract.org/2004/07/DorteMexAuthorize";
        static readonly XNamespace I = "http://www.w3.org/2001/XMLSchema-instance";

        public string Name => "GWAuthorize";

        public XElement Handle(string action, XElement request, HttpListenerRequest http)
        {
            var ns = request.Name.Namespace;
            var op = request.Name.LocalName;
            if (op != "GetGWAuthData")
                throw new SoapFault("GWAuthorize does not offer " + op);
            var acct = (string)request.Elements().FirstOrDefault(e => e.Name.LocalName == "acctNum") ?? "";
            var password = (string)request.Elements().FirstOrDefault(e => e.Name.LocalName == "bbs") ?? "";
            var file = Path.Combine(Program.DataDir, "GWAuthorize", "accounts.txt");
            var account = File.Exists(file)
                ? File.ReadAllLines(file).Select(l => l.Split('|')).FirstOrDefault(f => f.Length >= 4 && f[0].Trim() == acct.Trim() && f[1] == password)
                : null;
            XElement data, status;
            if (account == null)
            {
                data = new XElement(A + "GWAuthData", new XAttribute(I + "nil", true));
                status = Status("1", "The account number or password is not valid.");
            }
            else
            {
                data = new XElement(A + "GWAuthData",
                    new XElement(A + "GWLite", account.Length > 4 && account[4].Trim() == "1"),
                    new XElement(A + "Password", account[3]),
                    new XElement(A + "UserID", account[2]));
                status = Status("0", "");
            }
            return new XElement(ns + "GetGWAuthDataResponse",
                new XElement(ns + "GetGWAuthDataResult", new XAttribute(XNamespace.Xmlns + "a", A), new XAttribute(XNamespace.Xmlns + "i", I), data, status));
        }

        static XElement Status(string code, string message) =>
            new XElement(A + "Status", new XElement(A + "Code", code), new XElement(A + "Message", message));
    }
}
