/*
 * Parses an XML string once, at construction, and turns each Client element found at any depth
 * into a fresh ClientCreate with its outcome flags cleared.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace SFP
{
    public class ClientCreateXML
    {
        private XDocument _xdoc = new XDocument();

        /// <summary>
        /// A parse failure is rethrown as a plain Exception that carries only the original message.
        /// </summary>
        public ClientCreateXML(string xml)
        {
            try
            {
                using (StringReader sr = new StringReader(xml))
                {
                    _xdoc = XDocument.Load(sr);
                    sr.Dispose();
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        public List<ClientCreate> GetClientCreateList()
        {
            List<ClientCreate> clients = new List<ClientCreate>();
            try
            {
                // Each element needs first, last, email, last4 and encryptSSN attributes. A
                // missing one makes Value throw, and that message is rethrown, so one bad element
                // fails the whole list.
                clients = (from a in _xdoc.Descendants("Client")
                           select new ClientCreate()
                           {
                               first = a.Attribute("first").Value,
                               last = a.Attribute("last").Value,
                               email = a.Attribute("email").Value,
                               last4 = a.Attribute("last4").Value,
                               encrytedSSN = a.Attribute("encryptSSN").Value,
                               processed = false,
                               clientCreated = false,
                               clientUpdated = false,
                               errors = false,
                               errorMsg = null
                           }).ToList(); 
            }
            catch (System.Exception ex)
            {
                
                throw new System.Exception(ex.Message);
            }

            return clients;
        }
    }
}
