using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;
using static SFP.Tests.SfpRun;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SFP.Tests
{
    public class BatchTests
    {
        // A portal client matched by name and last 4, still without SSN and email.
        const string Baker = "<Client ID='1' First='Tom' Last='Baker' Email='' Last4='5555' EncryptedSSN='' Login='tbaker' Portal='Baker, Tom (5555)'/>";

        [Fact]
        public void Organizers_UploadToEachClientsFolder_AfterCreatingOrUpdatingTheClient()
        {
            using (var run = new SfpRun(clients: Baker))
            {
                var xml = run.UploadXml(Client("Tom", "Baker", "5555", "SSN-B", run.Input("baker.pdf", "Baker organizer")),
                    Client("Ann", "Lee", "8080", "SSN-L", run.Input("lee.pdf", "Lee organizer")));

                // Exit code 0 means every upload succeeded.
                Assert.Equal(0, run.Run("1", Key, "1001", xml));

                Assert.Equal("Baker organizer", File.ReadAllText(run.PortalFile("Baker, Tom (5555)", "baker.pdf")));
                Assert.Equal("Lee organizer", File.ReadAllText(run.PortalFile("Lee, Ann (8080)", "lee.pdf")));
                var clients = run.Account.Elements("Client").ToList();
                // The existing client now has the input's SSN and the email the Client helper
                // derives from the lowercased first name.
                Assert.Equal(new[] { "SSN-B", "tom@example.com" }, new[] { (string)clients[0].Attribute("EncryptedSSN"), (string)clients[0].Attribute("Email") });
                // The new client records as its creator the preparer login kept in SCODES.DAT for
                // the input's Preparer name.
                Assert.Equal("jdoe", (string)clients[1].Attribute("CreatedBy"));
                var report = run.Report("OrganizerRPT.htm");
                Assert.Contains("Organizer Upload Report", report);
                Assert.Contains("<td>Lee, Ann (8080)</td>", report);
                // CRLF in the expected text is swapped for Environment.NewLine so it matches the
                // report's line ends on any platform.
                Assert.Contains("<h2>Errors</h2>\r\n<div class=\"Summary\">No errors</div>".Replace("\r\n", System.Environment.NewLine), report);
                // After a full success the retry list is removed.
                Assert.False(File.Exists(run.RetryFile));
            }
        }

        // Without a kept login the dialog asks; the typed login uploads the batch (its calls, after
        // the dialog, on the thread that showed it) and is kept in SCODES.DAT.
        [Fact]
        public void WithoutAKeptLogin_TheTypedLoginUploadsAndIsKept()
        {
            using (var run = new SfpRun())
            {
                var logins = Path.Combine(run.App, "DDM", "SCODES.DAT");
                // With SCODES.DAT gone, SFP.exe has to ask for a login; SfpRun.Run answers the
                // dialog.
                File.Delete(logins);
                var xml = run.UploadXml(Client("Ann", "Lee", "8080", "SSN-L", run.Input("lee.pdf", "Lee organizer")));

                Assert.Equal(0, run.Run("1", Key, "1001", xml));

                Assert.Equal(new[] { "Portal Login" }, run.Dialogs);
                Assert.Equal("Lee organizer", File.ReadAllText(run.PortalFile("Lee, Ann (8080)", "lee.pdf")));
                // The typed login is saved under the preparer's name for account 1001.
                Assert.Equal("jdoe", new DDMPreparerXML(logins).LookupDDMPreparer("Jane Doe", 1001).login);
            }
        }

        [Fact]
        public void ClientCreate_CreatesNewClientsAndUpdatesFoundOnes()
        {
            using (var run = new SfpRun(clients: Baker))
            {
                var xml = run.Input("create.xml", "<ClientCreate><Client first='Rosa' last='Diaz' email='rosa@example.com' last4='2468' encryptSSN='SSN-D'/>" +
                    "<Client first='Tom' last='Baker' email='tom@example.com' last4='5555' encryptSSN='SSN-B'/></ClientCreate>");

                Assert.Equal(0, run.Run("2", Key, "1001", xml));

                var clients = run.Account.Elements("Client").ToDictionary(c => (string)c.Attribute("Portal"));
                Assert.Equal("SSN-D", (string)clients["Diaz, Rosa (2468)"].Attribute("EncryptedSSN"));
                Assert.Equal("SSN-B", (string)clients["Baker, Tom (5555)"].Attribute("EncryptedSSN"));
                // A created client gets every folder listed in the account's ClientFolders,
                // including "To Preparer".
                Assert.True(Directory.Exists(Path.Combine(run.Domain, "Users", "Clients", "Diaz, Rosa (2468)", "To Preparer")));
                var report = run.Report("ClientCreateRPT.htm");
                Assert.Contains("<td class=\"Name\">Diaz</td>", report);
                // The report lists only clients that were created; the updated existing client is
                // left out.
                Assert.DoesNotContain("Baker", report);
            }
        }

        [Fact]
        public void FileUpload_MissingFileExits8_AndARunWithoutInputResumesFromTheRetryList()
        {
            using (var run = new SfpRun())
            {
                var letter = Path.Combine(run.Root, "letter.pdf");
                // The second file path is never written, so it is missing at upload time.
                var xml = run.UploadXml(Client("Ann", "Lee", "8080", "SSN-L", run.Input("return.pdf", "2025 return"), letter));

                // Exit 8 signals a missing file, yet the file that did exist was still uploaded.
                Assert.Equal(8, run.Run("3", Key, "1001", xml));
                Assert.True(File.Exists(run.PortalFile("Lee, Ann (8080)", "return.pdf")));
                Assert.Contains("File " + letter + " does not exist.", run.Report("FileUploadRPT.htm"));
                // The retry list keeps only the missing file's path.
                Assert.Equal(new[] { letter }, XDocument.Load(run.RetryFile).Descendants("File").Select(f => (string)f.Attribute("path")));

                File.WriteAllText(letter, "engagement letter");
                // With no input path, the job resumes from the retry list left by the previous
                // run.
                Assert.Equal(0, run.Run("3", Key, "1001"));
                Assert.Equal("engagement letter", File.ReadAllText(run.PortalFile("Lee, Ann (8080)", "letter.pdf")));
                // Resuming does not create the client a second time.
                Assert.Single(run.Account.Elements("Client"));
                Assert.False(File.Exists(run.RetryFile));
            }
        }

        [Fact]
        public void AnotherCallerKey_Exits1BeforeAnything_AndIsNotLogged()
        {
            // The service is not started, so exit 1 shows that the key is checked before any
            // service call; the rejected key must also stay out of the log.
            using (var run = new SfpRun(startService: false))
            {
                Assert.Equal(1, run.Run("1", "guess", "1001", run.UploadXml()));
                Assert.Empty(run.Dialogs);
                Assert.DoesNotContain("guess", File.ReadAllText(Path.Combine(run.App, "BIN", "SFPLogs.txt")));
            }
        }

        [Theory]
        [InlineData("abc", 5, "Portal Error 5")] // not an account number
        [InlineData("1002", 10, "Portal Error 10")] // an account without a portal
        public void AccountWithoutPortal_ShowsTheErrorAndExits(string account, int code, string dialog)
        {
            using (var run = new SfpRun())
            {
                Assert.Equal(code, run.Run("1", Key, account, run.UploadXml(Client("Ann", "Lee", "8080", "S", run.Input("a.pdf", "a")))));
                Assert.Equal(new[] { dialog }, run.Dialogs);
                // The portal domain folder is never created, so nothing reached the portal.
                Assert.False(Directory.Exists(run.Domain));
            }
        }

        [Fact]
        public void ServiceDown_ShowsTheErrorAndExits6_KeepingTheRetryList()
        {
            using (var run = new SfpRun(startService: false))
            {
                Assert.Equal(6, run.Run("3", Key, "1001", run.UploadXml(Client("Ann", "Lee", "8080", "S", run.Input("a.pdf", "a")))));
                Assert.Equal(new[] { "Portal Error 6" }, run.Dialogs);
                // When the service is unreachable, the client stays in the retry list for a later
                // run.
                Assert.Single(XDocument.Load(run.RetryFile).Descendants("Client"));
            }
        }

        [Fact]
        public void MissingOrInvalidInputXml_Exits4Or7()
        {
            using (var run = new SfpRun())
            {
                // Exit 4 covers both a missing input argument and an input path that does not
                // exist. Exit 7 covers XML that parses but lacks required attributes, as well as
                // XML that does not parse.
                Assert.Equal(4, run.Run("2", Key, "1001"));
                Assert.Equal(4, run.Run("1", Key, "1001", Path.Combine(run.Root, "none.xml")));
                Assert.Equal(7, run.Run("1", Key, "1001", run.Input("bad.xml", "<Organizers><Client first='Ann'/></Organizers>")));
                Assert.Equal(7, run.Run("2", Key, "1001", run.Input("broken.xml", "<ClientCreate><Client")));
                Assert.Empty(run.Dialogs);
            }
        }

        [Fact]
        public void NotEnoughPortalSpace_Exits3_UploadingNothingAndKeepingTheClients()
        {
            // The quota is 1 MB and the first file is 1536 * 1024 = 1,572,864 one-byte chars,
            // which is over it. The whole batch is refused, including the small file, and both
            // clients go to the retry list.
            using (var run = new SfpRun(spaceMB: 1))
            {
                var big = run.Input("big.pdf", new string('x', 1536 * 1024));
                var xml = run.UploadXml(Client("Ann", "Lee", "8080", "S1", big), Client("Rosa", "Diaz", "2468", "S2", run.Input("small.pdf", "s")));

                Assert.Equal(3, run.Run("1", Key, "1001", xml));
                Assert.False(File.Exists(run.PortalFile("Lee, Ann (8080)", "big.pdf")));
                Assert.Equal(2, XDocument.Load(run.RetryFile).Descendants("Client").Count());
                Assert.Contains("Not enough space remaining in the portal.", run.Report("OrganizerRPT.htm"));
            }
        }

        [Fact]
        public void ReportThatCannotBeWritten_Exits9()
        {
            using (var run = new SfpRun())
            {
                // The report's folder does not exist, so writing the report fails with exit 9,
                // after the upload has already happened.
                var report = Path.Combine(run.Root, "no folder", "report.htm");
                Assert.Equal(9, run.Run("1", Key, "1001", run.UploadXml(Client("Ann", "Lee", "8080", "S", run.Input("a.pdf", "a"))), report));
                Assert.True(File.Exists(run.PortalFile("Lee, Ann (8080)", "a.pdf")));
            }
        }
    }
}
