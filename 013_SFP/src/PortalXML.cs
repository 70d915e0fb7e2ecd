using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using ZALNETEC;

namespace SFP
{
    /// <summary>
    /// The last reply of the portal service, a /ServiceInfo document with one element for each
    /// service asked for. One shared instance: each LoadXML replaces what it held.
    /// </summary>
    public sealed class PortalXML
    {
        private static readonly PortalXML instance = new PortalXML();
        private XDocument xdoc = new XDocument(new XElement("ServiceInfo"));

        private PortalXML()
        {
        }

        public static PortalXML Instance
        {
            get { return instance; }
        }

        /// <summary>
        /// Throws on text that is not XML, so a reply that cannot be read reaches the caller's catch.
        /// </summary>
        public void LoadXML(string xml)
        {
            xdoc = XDocument.Parse(xml);
        }

        private string Value(string part, string child, string attribute)
        {
            XElement e = xdoc.Root.Element(part);
            if (e != null && child != null) e = e.Element(child);
            if (e == null) return "";
            return attribute == null ? e.Value : (string)e.Attribute(attribute) ?? "";
        }

        /// <summary>/ServiceInfo/Error/@Message, or "" when the reply holds no error.</summary>
        public string ErrorMessage()
        {
            return Value("Error", null, "Message");
        }

        /// <summary>The Return of a CreateClient or UpdateClient reply ("True", "Exists" or a reason).</summary>
        public string ReturnCode()
        {
            string create = Value("CreateClient", "Return", null);
            return create.Length > 0 ? create : Value("UpdateClient", "Return", null);
        }

        /// <summary>/ServiceInfo/DomainName/Domain/@Name; "/NONE/" for an account without a portal.</summary>
        public string DomainName()
        {
            return Value("DomainName", "Domain", "Name");
        }

        public bool ValidAccount()
        {
            return DomainName().Length > 0 && DomainName() != "/NONE/";
        }

        /// <summary>
        /// Authenticated when /ServiceInfo/Authorization/Login/@PassFail is "True"; BadAccount when the
        /// account has no portal; Failed for any other login answer; WebServiceUnavailable when the reply
        /// holds no login answer at all.
        /// </summary>
        public AuthenCode AuthenPassed()
        {
            if (Value("Authorization", "Login", "PassFail") == "True") return AuthenCode.Authenticated;
            if (DomainName() == "/NONE/") return AuthenCode.BadAccount;
            if (Value("Authorization", "Login", "PassFail").Length > 0) return AuthenCode.Failed;
            return AuthenCode.WebServiceUnavailable;
        }

        /// <summary>Total portal space in MB, as the service gives it.</summary>
        public string PortalSize()
        {
            return Value("PortalData", "PortalSize", "Total");
        }

        /// <summary>Used and remaining portal space in MB; 0 when absent.</summary>
        public long PortalUsed()
        {
            long used;
            return long.TryParse(Value("PortalData", "PortalUsed", "Used"), out used) ? used : 0;
        }

        public long PortalRemaining()
        {
            long remaining;
            return long.TryParse(Value("PortalData", "PortalRemaining", "Remaining"), out remaining) ? remaining : 0;
        }

        /// <summary>The largest file the portal takes, in KB.</summary>
        public long MaxFileSize()
        {
            long max;
            return long.TryParse(Value("PortalData", "MaxFileSize", "MaxFileSize"), out max) ? max : 0;
        }

        /// <summary>The folder in each client's folder that the logged-in preparer's files go to.</summary>
        public string PreparerFolder()
        {
            return Value("PortalData", "PreparerFolder", "Folder");
        }

        /// <summary>
        /// The clients of /ServiceInfo/ClientInfoList. With none, an empty list when emptyIfNone is set,
        /// otherwise null.
        /// </summary>
        public List<PortalClient> GetClientList(bool emptyIfNone)
        {
            XElement list = xdoc.Root.Element("ClientInfoList");
            if (list == null || !list.Elements("Client").Any()) return emptyIfNone ? new List<PortalClient>() : null;
            return (from c in list.Elements("Client")
                    select new PortalClient(Convert.ToInt32((string)c.Attribute("ID")), (string)c.Attribute("First"), (string)c.Attribute("Last"),
                        (string)c.Attribute("Email"), (string)c.Attribute("Last4"), (string)c.Attribute("EncryptedSSN"),
                        (string)c.Attribute("Login"), (string)c.Attribute("Portal"))).ToList();
        }
    }
}
