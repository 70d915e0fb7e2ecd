/*
 * Runs SchInter.exe under mono as a child process, pointing it through two environment variables
 * at fresh per-test folders, then checks the XML files it leaves there or the .DWN and .CAL text
 * files it writes into the schedule folder. The constructor seeds a Google calendar folder and an
 * account file; Dispose deletes that test's schedule files and its temporary folder. Arguments are
 * passed in the order given on Run, with direction 1 sending and 2 reading, product 1 Google and 2
 * Outlook, and direction 3 listing calendars.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SchInter.Tests
{
    /// <summary>
    /// SchInter.exe run as its callers run it, against the Google and Outlook stand-ins' folders (fresh
    /// for each test). It writes into belritec13/schedule on the root of its drive, which the
    /// installation provides; each test's user name is new, and its files are removed afterwards.
    /// </summary>
    public sealed class JobTests : IDisposable
    {
        /// <summary>
        /// Folder holding the test assembly, where SchInter.exe is expected beside it.
        /// </summary>
        static readonly string Out = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// CreateDirectory returns the existing folder if present, so this only builds the path on
        /// the first run; it is static and shared by every test.
        /// </summary>
        static readonly string Schedule = Directory.CreateDirectory(Path.Combine(Path.GetPathRoot(Out), "belritec13", "schedule")).FullName;
        const string User = "pat@example.com", Password = "secret-1";

        /// <summary>
        /// xUnit builds a new instance per test, so each test gets its own random folder tree.
        /// </summary>
        readonly string root = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "schinter-" + Path.GetRandomFileName())).FullName;
        /// <summary>
        /// "T" plus eight hex digits of a new GUID, used as the file name prefix in the schedule
        /// folder.
        /// </summary>
        readonly string belritecUser = "T" + Guid.NewGuid().ToString("N").Substring(0, 8);
        string Google => Path.Combine(root, "google");
        string Outlook => Path.Combine(root, "outlook");
        /// <summary>
        /// The user's own calendar is the folder named after the user inside the user's folder.
        /// </summary>
        string Calendar => Path.Combine(Google, User, User);

        public JobTests()
        {
            // Creating the nested calendar path also creates the google and user folders above it.
            Directory.CreateDirectory(Calendar);
            Directory.CreateDirectory(Outlook);
            // The only accepted sign-in is this user with this password; any other pair is
            // refused.
            File.WriteAllText(Path.Combine(Google, "accounts.txt"), User + "|" + Password + "\n");
        }

        public void Dispose()
        {
            // Matches both .DWN and .CAL for this test's user.
            foreach (var f in Directory.GetFiles(Schedule, belritecUser + ".*")) File.Delete(f);
            Directory.Delete(root, true);
        }

        /// <summary>direction product title description location HHMM MMDDYYYY HHMM MMDDYYYY user password BelritecUser</summary>
        void Run(params string[] args)
        {
            // Every argument is quoted so that empty strings stay as arguments and "Smith, John"
            // stays as one.
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(Out, "SchInter.exe") + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
            { UseShellExecute = false, RedirectStandardOutput = true };
            start.EnvironmentVariables["GDATA_STANDIN_FOLDER"] = Google;
            start.EnvironmentVariables["OUTLOOK_STANDIN_FOLDER"] = Outlook;
            using (var p = Process.Start(start))
            {
                // Draining output before waiting keeps the child from blocking on a full pipe.
                p.StandardOutput.ReadToEnd();
                Assert.True(p.WaitForExit(60000));
                Assert.Equal(0, p.ExitCode);
            }
        }

        string Output(string ext) => File.ReadAllText(Path.Combine(Schedule, belritecUser + ext));

        /// <summary>
        /// A null "where" element is skipped by the XElement constructor, so the event then has no
        /// location.
        /// </summary>
        void GoogleEvent(string name, string status, string title, string start, string end, string where = null) =>
            new XElement("event", new XAttribute("status", "http://schemas.google.com/g/2005#event." + status), new XElement("title", title),
                new XElement("content", title + " notes"), where == null ? null : new XElement("where", new XAttribute("valueString", where)),
                new XElement("when", new XAttribute("startTime", start), new XAttribute("endTime", end))).Save(Path.Combine(Calendar, name + ".xml"));

        void OutlookAppointment(string name, string subject, string start, string end) =>
            new XElement("Appointment", new XElement("Subject", subject), new XElement("Body", subject + " notes"), new XElement("Location", "Branch"),
                new XElement("Start", start), new XElement("End", end)).Save(Path.Combine(Outlook, name + ".xml"));

        [Fact]
        public void SendToGoogle_KeepsTheEventInTheUsersCalendar()
        {
            // Send to Google; 0930 on 03162027 must arrive as 2027-03-16T09:30:00.
            Run("1", "1", "Smith, John", "Tax review", "Main office", "0930", "03162027", "1045", "03162027", User, Password, belritecUser);

            var e = XElement.Load(Directory.GetFiles(Calendar).Single());
            Assert.Equal(new[] { "Smith, John", "Tax review", "Main office", "2027-03-16T09:30:00", "2027-03-16T10:45:00" },
                new[] { (string)e.Element("title"), (string)e.Element("content"), (string)e.Element("where").Attribute("valueString"),
                    (string)e.Element("when").Attribute("startTime"), (string)e.Element("when").Attribute("endTime") });
            // A successful send leaves no .CAL file behind.
            Assert.False(File.Exists(Path.Combine(Schedule, belritecUser + ".CAL")));
        }

        [Fact]
        public void SendToOutlook_SavesTheAppointmentInTheCalendar()
        {
            // Outlook needs no account, so user and password are empty.
            Run("1", "2", "Jones, Mary", "Quarterly estimate", "Branch", "1400", "03182027", "1530", "03182027", "", "", belritecUser);

            var a = XElement.Load(Directory.GetFiles(Outlook).Single());
            Assert.Equal(new[] { "Jones, Mary", "Quarterly estimate", "Branch", "2027-03-18T14:00:00", "2027-03-18T15:30:00" },
                new[] { "Subject", "Body", "Location", "Start", "End" }.Select(n => (string)a.Element(n)));
        }

        [Fact]
        public void ReadGoogle_WritesTheRangesEventsByStart_WithoutCanceledOnes()
        {
            GoogleEvent("a", "confirmed", "Late", "2027-03-31T16:00:00", "2027-03-31T17:30:00", "Room 2");
            GoogleEvent("b", "confirmed", "Early", "2027-03-01T08:05:00", "2027-03-01T08:20:00");
            GoogleEvent("c", "canceled", "Called off", "2027-03-12T10:00:00", "2027-03-12T11:00:00");
            GoogleEvent("d", "confirmed", "April", "2027-04-01T09:00:00", "2027-04-01T10:00:00");
            GoogleEvent("e", "confirmed", "February", "2027-02-28T09:00:00", "2027-02-28T10:00:00");
            GoogleEvent("f", "confirmed", "Two days", "2027-03-28T09:00:00", "2027-03-29T17:00:00");

            // Range 03/01 to 03/31. The event at 16:00 on the 31st is kept while February, April
            // and canceled events are dropped, and lines follow start time rather than file name.
            Run("2", "1", "", "", "", "0000", "03012027", "0000", "03312027", User, Password, belritecUser);

            // Fields are joined by "||" and each record ends "!!\r\n"; the last field is minutes,
            // as in 08:05 to 08:20 giving 15 and 03-28 09:00 to 03-29 17:00 giving 32 hours, 1920.
            Assert.Equal("Early||Early notes||||0805||03012027||15!!\r\nTwo days||Two days notes||||0900||03282027||1920!!\r\nLate||Late notes||Room 2||1600||03312027||90!!\r\n", Output(".DWN"));
        }

        [Fact]
        public void ReadOutlook_WritesTheAppointmentsInTheRange()
        {
            OutlookAppointment("a", "Jones, Mary", "2027-03-18T14:00:00", "2027-03-18T15:30:00");
            OutlookAppointment("b", "April", "2027-04-02T09:00:00", "2027-04-02T09:30:00");

            Run("2", "2", "", "", "", "0000", "03012027", "0000", "03312027", "", "", belritecUser);

            // 14:00 to 15:30 gives 90; the April 2 appointment lies outside the range.
            Assert.Equal("Jones, Mary||Jones, Mary notes||Branch||1400||03182027||90!!\r\n", Output(".DWN"));
        }

        // A calendar Outlook cannot read gives the error line, not an empty result.
        [Fact]
        public void ReadOutlook_WritesOutlooksError()
        {
            // An unparsable start makes the whole read fail.
            OutlookAppointment("a", "Damaged", "not a date", "2027-03-18T15:30:00");

            Run("2", "2", "", "", "", "0000", "03012027", "0000", "03312027", "", "", belritecUser);

            Assert.StartsWith("*ERROR: ", Output(".DWN"));
        }

        [Fact]
        public void ListCalendars_WritesTitleAndIdOfEachOwnCalendar()
        {
            // A second calendar whose title comes from title.txt and whose id is its folder name.
            Directory.CreateDirectory(Path.Combine(Google, User, "holidays"));
            File.WriteAllText(Path.Combine(Google, User, "holidays", "title.txt"), "Office holidays");

            Run("3", "1", "", "", "", "0000", "00000000", "0000", "00000000", User, Password, belritecUser);

            // The own calendar is titled with the user name and its id has '@' written as %40.
            Assert.Equal(User + "||pat%40example.com\r\nOffice holidays||holidays\r\n", Output(".CAL"));
        }

        [Fact]
        public void RefusedSignIn_WritesTheErrorLine_AndStoresNothing()
        {
            Run("2", "1", "", "", "", "0000", "03012027", "0000", "03312027", User, "wrong", belritecUser);
            // A refused read writes the error to .DWN with no line ending.
            Assert.Equal("*ERROR: Invalid credentials", Output(".DWN"));

            Run("1", "1", "Smith, John", "", "", "0930", "03162027", "1045", "03162027", "nobody@example.com", Password, belritecUser);
            // A refused send writes its error to .CAL instead, and nothing is stored.
            Assert.Equal("*ERROR: Invalid credentials", Output(".CAL"));
            Assert.Empty(Directory.GetFiles(Calendar));
        }

        [Fact]
        public void ElevenArguments_DoNoJobAndWriteNoError()
        {
            // With no user name the output file would be named just ".CAL"; removing it first lets
            // its absence show nothing was written.
            var noUser = Path.Combine(Schedule, ".CAL");
            if (File.Exists(noUser)) File.Delete(noUser);

            // Only eleven arguments: the last one, the user name, is left out.
            Run("1", "1", "Smith, John", "", "", "0930", "03162027", "1045", "03162027", User, Password);

            Assert.Empty(Directory.GetFiles(Calendar));
            Assert.False(File.Exists(noUser));
        }
    }
}
