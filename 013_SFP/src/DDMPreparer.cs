/*
 * Keeps a list of preparer credentials (name, login, password, account number) in an XML file that
 * is encrypted on disk. DDMPreparerXML decrypts and parses the file in its constructor, serves
 * lookups and replacements from an in-memory list, and rewrites the whole encrypted file in
 * SaveDDMPreparerList. FileEncryption provides the symmetric encryption: every helper goes through
 * EncryptBytes or DecryptBytes, so the same key string must be used in both directions. Changes
 * made with AddDDMPreparer stay in memory until the list is saved.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace SFP
{
    public class DDMPreparer
    {
        public string name { get; set; }
        public string login { get; set; }
        public string pwd { get; set; }
        public int acctnum { get; set; }

        public DDMPreparer(string Name, string Login, string PWD, int AcctNum)
        {
            name = Name;
            login = Login;
            pwd = PWD;
            acctnum = AcctNum;
        }

        public DDMPreparer()
        {
        }
    }

    public static class FileEncryption
    {
        public static byte[] EncryptBytes(byte[] bInput, string key)
        {
            // encrypt bytes
            System.Text.UnicodeEncoding UE = new System.Text.UnicodeEncoding();
            // The key string's UTF-16 bytes serve as both key and IV. The string must therefore
            // give exactly the 16-byte block size, which is 8 characters, or CreateEncryptor
            // throws.
            byte[] bKey = UE.GetBytes(key);
            // RijndaelManaged defaults to CBC with PKCS7 padding, so the output always grows to
            // the next multiple of 16 bytes: 20 input bytes give 32, and 16 give 32.
            System.IO.MemoryStream msEncrypt = new System.IO.MemoryStream();
            // declare a RijndaelManaged object
            // used to encrypt the data.
            System.Security.Cryptography.RijndaelManaged RMCrypto =
            new System.Security.Cryptography.RijndaelManaged();
            // Create a CryptoStream using the MemoryStream
            // and the passed key and initialization vector (IV).
            System.Security.Cryptography.CryptoStream csEncrypt =
            new System.Security.Cryptography.CryptoStream(
            msEncrypt
            ,RMCrypto.CreateEncryptor(bKey, bKey)
            ,System.Security.Cryptography.CryptoStreamMode.Write);
            // Closing the CryptoStream flushes the final padded block. ToArray still works on a
            // closed MemoryStream, which is why it can come after Close.
            csEncrypt.Write(bInput, 0, bInput.Length);
            // close the crypto stream
            csEncrypt.Close();
            // close the memory stream
            msEncrypt.Close();
            // return the encrypted memory stream
            return (msEncrypt.ToArray());
        }

        /// <summary>
        /// Must use the same key string that encrypted the data. A wrong key or damaged input can
        /// surface as a CryptographicException from the padding check while reading.
        /// </summary>
        public static byte[] DecryptBytes(byte[] bInput, string key)
        {
            // decrypt bytes
            System.Text.UnicodeEncoding UE = new System.Text.UnicodeEncoding();
            byte[] bKey = UE.GetBytes(key);
            System.IO.MemoryStream msEncrypt = new System.IO.MemoryStream(bInput);
            System.Security.Cryptography.RijndaelManaged RMCrypto =
            new System.Security.Cryptography.RijndaelManaged();
            // Create a Stream
            System.Security.Cryptography.CryptoStream csDecrypt =
            new System.Security.Cryptography.CryptoStream(
            msEncrypt
            ,RMCrypto.CreateDecryptor(bKey, bKey)
            ,System.Security.Cryptography.CryptoStreamMode.Read);
            System.IO.MemoryStream msOutput = new System.IO.MemoryStream();
            // Reads plain bytes one at a time until the CryptoStream reports end of data with -1.
            int lData;
            while( (lData = csDecrypt.ReadByte()) != -1) msOutput.WriteByte((byte)lData);
            // close the output stream
            msOutput.Close();
            // close the crypto stream
            csDecrypt.Close();
            // close the memory stream
            msEncrypt.Close();
            // return the decrypted memory stream
            return (msOutput.ToArray());
        }

        /// <summary>
        /// Encrypts the rest of msInput into fileOutput, replacing any existing file, and closes
        /// both streams.
        /// </summary>
        public static void EncryptMemoryStream(System.IO.MemoryStream msInput, string fileOutput, string key)
        {
            // encrypt streams
            System.IO.FileStream fsOutput =
            new System.IO.FileStream(fileOutput, System.IO.FileMode.Create);
            System.IO.BinaryReader brInput = new System.IO.BinaryReader(msInput);
            // ReadBytes returns at most the bytes left, so asking for Length + 1 still yields
            // exactly the remaining content, read from msInput's current position.
            byte[] bInput = brInput.ReadBytes((int)msInput.Length + 1);
            msInput.Close();
            byte[] bOutput = EncryptBytes(bInput, key);
            fsOutput.Write(bOutput, 0, bOutput.Length);
            fsOutput.Close();
        }

        public static void EncryptFileStream(System.IO.FileStream fsInput, System.IO.FileStream fsOutput, string key)
        {
            // encrypt streams
            System.IO.BinaryReader brInput = new System.IO.BinaryReader(fsInput);
            byte[] bInput = brInput.ReadBytes((int)fsInput.Length + 1);
            fsInput.Close();
            byte[] bOutput = EncryptBytes(bInput, key);
            fsOutput.Write(bOutput, 0, bOutput.Length);
            fsOutput.Close();
        }

        public static void DecryptFileStream(System.IO.FileStream fsInput, System.IO.FileStream fsOutput, string key)
        {
            // decrypt streams
            System.IO.BinaryReader brInput = new System.IO.BinaryReader(fsInput);
            byte[] bInput = brInput.ReadBytes((int)fsInput.Length + 1);
            fsInput.Close();
            byte[] bOutput = DecryptBytes(bInput, key);
            fsOutput.Write(bOutput, 0, bOutput.Length);
            fsOutput.Close();
        }

        /// <summary>
        /// Decrypts the file into msOutput at its current position. It closes fsInput but leaves
        /// msOutput open for the caller to read.
        /// </summary>
        public static void DecryptMemoryStream(System.IO.FileStream fsInput, ref System.IO.MemoryStream msOutput, string key)
        {
            // decrypt streams
            System.IO.BinaryReader brInput = new System.IO.BinaryReader(fsInput);
            byte[] bInput = brInput.ReadBytes((int)fsInput.Length + 1);
            fsInput.Close();
            byte[] bOutput = DecryptBytes(bInput, key);
            msOutput.Write(bOutput, 0, bOutput.Length);
        }

        /// <summary>
        /// Opens fileInput, which must exist, and creates or truncates fileOutput;
        /// EncryptFileStream closes both.
        /// </summary>
        public static void EncryptFile(string fileInput, string fileOutput, string key)
        {
            // encrypt streams
            // Create n input FileStream
            System.IO.FileStream fsInput =
            new System.IO.FileStream(fileInput,System.IO.FileMode.Open);
            System.IO.FileStream fsEncrypted =
            new System.IO.FileStream(fileOutput, System.IO.FileMode.Create);
            EncryptFileStream(fsInput, fsEncrypted, key);
        }

        /// <summary>
        /// Same stream handling as EncryptFile, but it decrypts.
        /// </summary>
        public static void DecryptFile(string fileInput, string fileOutput, string key)
        {
            // decrypt streams
            // Create n input FileStream
            System.IO.FileStream fsInput =
            new System.IO.FileStream(fileInput, System.IO.FileMode.Open);
            System.IO.FileStream fsDecrypted =
            new System.IO.FileStream(fileOutput, System.IO.FileMode.Create);
            DecryptFileStream(fsInput, fsDecrypted, key);
        }
    }

    public class DDMPreparerXML
    {
        private string _DDMPreparerFile = string.Empty;
        private XDocument _xdoc = new XDocument();
        private List<DDMPreparer> _DDMPreparerList = new List<DDMPreparer>();
        /// <summary>
        /// Collects progress markers while loading, so a failure message shows how far the
        /// constructor got.
        /// </summary>
        private string errorlog = string.Empty;

        /// <summary>
        /// A missing file leaves the list empty but keeps the path, so SaveDDMPreparerList can
        /// create the file later. Any failure during loading is rethrown with the errorlog trail.
        /// </summary>
        public DDMPreparerXML(string path)
        {
            _DDMPreparerFile = path;
            errorlog += " _DDMPreparerFile: " + path;
            if (File.Exists(path))
            {
                try
                {
                    FileStream ftmp = new FileStream(path, FileMode.Open);
                    errorlog += " file stream opened ";
                    MemoryStream ms = new MemoryStream();
                    FileEncryption.DecryptMemoryStream(ftmp, ref ms, "KEYPLACE");
                    ftmp.Close();
                    errorlog += " file decrypted ";
                    // ASCII decoding turns any byte above 127 into '?'.
                    string xmltmp = Encoding.ASCII.GetString(ms.ToArray());
                    ms.Dispose();
                    errorlog += " file turned into xml ";
                    using (StringReader sr = new StringReader(xmltmp))
                    {
                        _xdoc = XDocument.Load(sr);
                        sr.Dispose();
                    }
                    errorlog += " xml loaded ";
                    _DDMPreparerList = GetDDMPreparerList();
                }
                catch (System.Exception ex)
                {
                    throw new System.Exception("DDMPreparer Instantiation: " + ex.Message + " log: " + errorlog);
                }
            }
        }

        /// <summary>
        /// Tries an exact name and account match first, then falls back to the name alone.
        /// SingleOrDefault throws on duplicates, and the catch retries by name, which returns null
        /// if that is ambiguous too. With entries (A, 5) and (A, 7), looking up (A, 9) finds no
        /// exact match and two by name, so the result is null.
        /// </summary>
        public DDMPreparer LookupDDMPreparer(string name, int acctnum)
        {
            DDMPreparer preparer = null;
            try
            {
                preparer = (from n in _DDMPreparerList
                        where n.name.Equals(name) && n.acctnum.Equals(acctnum)
                        select n).SingleOrDefault();

                if (preparer == null)
                {
                    preparer = (from a in _DDMPreparerList
                            where a.name.Equals(name)
                            select a).SingleOrDefault();
                }
            }
            catch
            {
                try
                {
                    preparer = (from a in _DDMPreparerList
                            where a.name.Equals(name)
                            select a).SingleOrDefault();
                }
                catch
                {
                    preparer = null;
                }
            }

            return preparer;
        }

        /// <summary>
        /// Replaces whatever LookupDDMPreparer returns, including a name-only match. Adding (A, 7)
        /// when the list holds only (A, 5) therefore removes (A, 5). Only the in-memory list
        /// changes.
        /// </summary>
        public void AddDDMPreparer(DDMPreparer newPreparer)
        {
            DDMPreparer currentPreparer = LookupDDMPreparer(newPreparer.name, newPreparer.acctnum);
            if (currentPreparer != null)
            {
                _DDMPreparerList.Remove(currentPreparer);
            }
            _DDMPreparerList.Add(newPreparer);
        }

        /// <summary>
        /// The first pass needs a numeric acctnum on every element. If any is missing or not a
        /// number, the whole list is read again with acctnum 0 for all entries. If that also fails,
        /// the first error's message is thrown.
        /// </summary>
        private List<DDMPreparer> GetDDMPreparerList()
        {
            List<DDMPreparer> PreparerList = new List<DDMPreparer>();

            try
            {
                PreparerList = (from a in _xdoc.Descendants("Preparer")
                                select new DDMPreparer()
                                {
                                    name = a.Attribute("name").Value,
                                    login = a.Attribute("login").Value,
                                    pwd = a.Attribute("pwd").Value,
                                    acctnum = Convert.ToInt32(a.Attribute("acctnum").Value)
                                }).ToList();
            }
            catch (System.Exception ex)
            {
                //legacy support (w/o acctnum)
                try
                {
                    PreparerList = (from a in _xdoc.Descendants("Preparer")
                                    select new DDMPreparer()
                                    {
                                        name = a.Attribute("name").Value,
                                        login = a.Attribute("login").Value,
                                        pwd = a.Attribute("pwd").Value,
                                        acctnum = 0
                                    }).ToList();
                }
                catch
                {
                    throw new System.Exception(ex.Message);
                }
            }

            return PreparerList;
        }

        /// <summary>
        /// Writes the whole list as Preparers/Preparer elements, encrypts it with the same key the
        /// constructor uses, and overwrites the file at the constructor's path.
        /// </summary>
        public void SaveDDMPreparerList()
        {
            XElement xDDMPreparers = 
                            new XElement("Preparers",
                                from d in _DDMPreparerList
                                select new XElement("Preparer",
                                new XAttribute("name", d.name),
                                new XAttribute("login", d.login),
                                new XAttribute("pwd", d.pwd),
                                new XAttribute("acctnum", d.acctnum)
                                ));

            // Encoding.Default is the system code page, while loading decodes as ASCII, so names,
            // logins and passwords must stay ASCII to come back unchanged after a save and load.
            MemoryStream ms = new MemoryStream(System.Text.Encoding.Default.GetBytes(xDDMPreparers.ToString()));
            FileEncryption.EncryptMemoryStream(ms, _DDMPreparerFile, "KEYPLACE");
        }
    }
}
