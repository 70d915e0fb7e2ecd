using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using FileHelpers;
using OComCal;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace OComCal.Tests
{
    // OComCal's own jobs: the appts.sch record, and PushPull with Outlook.com (the Live stand-in's
    // folder) and with Outlook (the Outlook stand-in's folder).
    public class OComCalTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance for each test, so a GUID per instance keeps test folders
        /// apart.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "OComCalTests-" + Guid.NewGuid().ToString("N"));

        public OComCalTests()
        {
            // Fixing the culture keeps date and number formatting independent of the machine's
            // settings.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
            Directory.CreateDirectory(Path.Combine(dir, "live"));
            // One account with its password. The tests type these into the sign-in form, and a
            // different password is refused with access_denied.
            File.WriteAllText(Path.Combine(dir, "live", "accounts.txt"), "pat@outlook.com|s3cret\n");
            Environment.SetEnvironmentVariable("LIVE_STANDIN_FOLDER", Path.Combine(dir, "live"));
            Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_FOLDER", Path.Combine(dir, "outlook"));
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("LIVE_STANDIN_FOLDER", null);
            Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_FOLDER", null);
            // An IOException during cleanup is ignored so that a file still in use does not fail
            // the test.
            try { Directory.Delete(dir, true); } catch (IOException) { }
        }

        // Runs the action; each window it opens gets answered: the sign-in window with the account
        // and password, any other (a message box) is closed. Gives the titles seen.
        private static List<string> WhileShowing(Action action, string account, string password)
        {
            // Forms already open before the action are ignored; only windows the action opens are
            // handled.
            var seen = new List<string>();
            var before = Application.OpenForms.Cast<Form>().ToList();
            // A WinForms timer ticks on the thread that created it, and only while that thread
            // pumps messages. The handler therefore runs while the action shows a modal window or
            // runs another message loop.
            var t = new System.Windows.Forms.Timer { Interval = 200 };
            t.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Except(before).ToList())
                {
                    // A title already seen is skipped, so each window is answered once, and a
                    // window with the same title as an earlier one is also skipped.
                    if (!f.Visible || seen.Contains(f.Text)) continue;
                    seen.Add(f.Text);
                    // The sign-in form's controls are found by name, filled in, and submitted with
                    // a simulated click.
                    if (f is LiveAuthForm)
                    {
                        f.Controls["accountTXT"].Text = account;
                        f.Controls["passwordTXT"].Text = password;
                        ((Button)f.Controls["signInBTN"]).PerformClick();
                    }
                    else f.Close();
                }
            };
            t.Start();
            // The finally block stops and disposes the timer even if the action throws.
            try { action(); }
            finally { t.Stop(); t.Dispose(); }
            return seen;
        }

        // An item as MibeRex makes it (the control's own type; DorriRen's OComCal.CalendarItem derives from it).
        private static System.Windows.Forms.Calendar.CalendarItem Item(DateTime start, DateTime end)
        {
            // The fields set here are the ones the push maps: first and last name become the
            // title, comment becomes the description, and street becomes the location.
            var ci = new System.Windows.Forms.Calendar.CalendarItem(new Calendar());
            ci.firstName = "Ann";
            ci.lastName = "Adams";
            ci.comment = "Bring the W-2s";
            ci.street = "12 Elm St";
            ci.StartDate = start;
            ci.EndDate = end;
            return ci;
        }

        [Fact]
        public void AppointmentRecordRoundTripsWithCrlfEnds()
        {
            var a = new Appointment
            {
                preparer = "pat", apptType = "I", firstName = "Ann", lastName = "Adams", companyName = "",
                clientStat = "X", ssn = "123456789", phoneDay = "5551234567", comment = "Bring the\r\nW-2s",
                street = "12 Elm St", city = "Springfield", st = "IL", zip = "62701", groupGUID = "",
                privateFlag = true, exported = true, recordNumber = 7, recurrenceGUID = "", recurrenceType = "",
                weekDays = 0, weekOfMonth = 0, recurrenceEnd = new DateTime(2015, 4, 15),
                start = new DateTime(2015, 2, 3, 9, 30, 0), end = new DateTime(2015, 2, 3, 10, 15, 0), showedUp = "Y"
            };
            // Each record ends with CRLF, giving 641 chars per record: 639 of fields plus the
            // 2-char line end.
            var engine = new FileHelperEngine<Appointment> { NewLineForWrite = "\r\n" };
            string record = engine.WriteString(new[] { a, a });

            // Two records of 641 chars each, with the first line end at offsets 639 and 640.
            Assert.Equal(2 * 641, record.Length);
            Assert.Equal("\r\n", record.Substring(639, 2));
            // The preparer field is padded to 8 chars ("pat" plus 5 spaces), followed by the
            // one-char type "I" and then the first name.
            Assert.StartsWith("pat     IAnn", record);   // a line break in the comment is dropped
            // The SSN is written in scrambled form, yet reading back restores "123456789", as the
            // comparison below expects.
            Assert.DoesNotContain("123456789", record);   // the SSN is kept scrambled

            string file = Path.Combine(dir, "appts.sch");
            File.WriteAllText(file, record, Encoding.ASCII);
            // Index 1 reads the second record, which checks that the first record's length and
            // line end left the reader aligned.
            Appointment b = engine.ReadFile(file)[1];
            Assert.False(engine.ErrorManager.HasErrors);
            // The comment comes back as "Bring theW-2s" with its CRLF removed. imported was never
            // set on a, so it reads back false.
            Assert.Equal(new object[] { "pat", "Ann", "Adams", "123456789", "Bring theW-2s", "62701", true, false, true, 7, a.start, a.end, a.recurrenceEnd, "Y" },
                         new object[] { b.preparer, b.firstName, b.lastName, b.ssn, b.comment, b.zip, b.privateFlag, b.imported, b.exported, b.recordNumber, b.start, b.end, b.recurrenceEnd, b.showedUp });
        }

        [Fact]
        public void PushesToOutlookComAndPullsBack()
        {
            DateTime start = new DateTime(2015, 2, 3, 9, 30, 0);
            var pp = new PushPull(new PushPullArgs { product = 3, loggedInUser = "pat" }, Item(start, start.AddHours(1)));
            bool sent = false;
            // Pushing opens exactly one window, the sign-in form, which WhileShowing fills with
            // the seeded account.
            List<string> seen = WhileShowing(() => sent = pp.SendAppt2OutlookCom(), "pat@outlook.com", "s3cret");
            Assert.True(sent);
            Assert.Equal(new[] { "Sign in to Outlook.com" }, seen);

            XElement ev = XElement.Load(Directory.GetFiles(Path.Combine(dir, "live", "pat@outlook.com", "events")).Single());
            Assert.Equal("Ann Adams", (string)ev.Element("name"));
            Assert.Equal("Bring the W-2s", (string)ev.Element("description"));
            // start_time is stored with an offset, so both sides are compared in UTC.
            Assert.Equal(start.ToUniversalTime(), DateTimeOffset.Parse((string)ev.Element("start_time")).UtcDateTime);

            List<PushPull> pulled = null;
            // A new PushPull signs in again, so the same credentials are supplied for the pull.
            WhileShowing(() => pulled = new PushPull(new PushPullArgs(), Item(start, start)).GetOutlookComAppts(), "pat@outlook.com", "s3cret");
            PushPull p = Assert.Single(pulled);
            Assert.Equal(new object[] { "Ann Adams", "Bring the W-2s", "12 Elm St", start, start.AddHours(1) },
                         new object[] { p.title, p.description, p.location, p.startdate, p.enddate });
        }

        [Fact]
        public void RefusedSignInComesBackAsAnErrorEntry()
        {
            List<PushPull> pulled = null;
            // With a wrong password the pull does not throw; it returns one entry whose title
            // carries the error text.
            WhileShowing(() => pulled = new PushPull(new PushPullArgs(), Item(DateTime.Today, DateTime.Today)).GetOutlookComAppts(), "pat@outlook.com", "wrong");
            PushPull p = Assert.Single(pulled);
            Assert.StartsWith("*ERROR:", p.title);
            Assert.Contains("access_denied", p.title);
        }

        [Fact]
        public void PushesToOutlookAndPullsTheDateRangeBack()
        {
            DateTime start = new DateTime(2015, 2, 3, 9, 30, 0);
            List<string> seen = WhileShowing(() =>
            {
                // These pushes open no windows, so no credentials are given and the list of seen
                // titles must stay empty.
                Assert.True(new PushPull(new PushPullArgs { product = 2 }, Item(start, start.AddMinutes(45))).SendAppt2Outlook());
                Assert.True(new PushPull(new PushPullArgs { product = 2 }, Item(start.AddDays(40), start.AddDays(40).AddHours(1))).SendAppt2Outlook());
            }, null, null);
            Assert.Empty(seen);
            // One file per pushed appointment.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(dir, "outlook")).Length);

            // The item's span, from the start day to seven days later, sets the range to pull: it
            // includes the first appointment and excludes the one 40 days later.
            List<PushPull> pulled = new PushPull(new PushPullArgs { product = 2 }, Item(start.Date, start.Date.AddDays(7))).getOutlookAppts();
            PushPull p = Assert.Single(pulled);
            Assert.Equal(new object[] { "Ann Adams", "Bring the W-2s", "12 Elm St", start, start.AddMinutes(45) },
                         new object[] { p.title, p.description, p.location, p.startdate, p.enddate });
        }
    }
}
