// Stand-in for the Outlook host program (Microsoft.Office.Interop.Outlook), the members the suite
// calls (OComCal's PushPull and SchInter): the default calendar folder, creating, saving and
// sending an appointment, and reading the calendar's items sorted and restricted by a filter
// "[Start] >= '<date>' AND [End] <= '<date>'" (dates in the current culture, as Outlook takes them).
// The calendar is a local folder: OUTLOOK_STANDIN_FOLDER, else OutlookStandIn in the local
// application data; one XML file per appointment (Subject, Body, Location, Start, End, to the minute
// as Outlook keeps them).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace Microsoft.Office.Interop.Outlook
{
    public enum OlDefaultFolders { olFolderCalendar = 9 }
    public enum OlItemType { olAppointmentItem = 1 }
    public enum OlInspectorClose { olSave = 0, olDiscard = 1, olPromptForSave = 2 }

    [System.Runtime.InteropServices.ProgId("Outlook.Application")]
    public class Application
    {
        public NameSpace Session { get; } = new NameSpace();

        /// <summary>
        /// The ItemType argument is ignored and an appointment is always created here, unlike
        /// Outlook, which creates an item of the requested type.
        /// </summary>
        public object CreateItem(OlItemType ItemType)
        {
            return new AppointmentItemClass(Folder.Path, null);
        }
    }

    public class NameSpace
    {
        public Folder GetDefaultFolder(OlDefaultFolders FolderType)
        {
            return new Folder();
        }
    }

    public class Folder
    {
        internal static string Path
        {
            get
            {
                string p = Environment.GetEnvironmentVariable("OUTLOOK_STANDIN_FOLDER");
                if (string.IsNullOrEmpty(p))
                    p = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "OutlookStandIn");
                Directory.CreateDirectory(p);
                return p;
            }
        }

        public Items Items
        {
            get
            {
                return new Items(Directory.GetFiles(Path, "*.xml").Select(f => AppointmentItemClass.Load(f)));
            }
        }
    }

    public class Items : IEnumerable
    {
        private List<AppointmentItemClass> list;

        internal Items(IEnumerable<AppointmentItemClass> items) { list = items.ToList(); }

        /// <summary>
        /// Stored but never read in this stub, so recurring appointments are not expanded; in
        /// Outlook, with the items sorted on Start, setting it expands them into their occurrences.
        /// </summary>
        public bool IncludeRecurrences { get; set; }

        public int Count { get { return list.Count; } }

        /// <summary>
        /// Only Start, End and Subject can be sorted on here; any other property throws
        /// ArgumentException, where Outlook sorts on any sortable item property.
        /// </summary>
        public void Sort(string Property, object Descending = null)
        {
            Func<AppointmentItemClass, IComparable> key = Field(Property);
            list = list.OrderBy(key).ToList();
            if (Descending is bool && (bool)Descending) list.Reverse();
        }

        // Outlook's filter: conditions "[Field] op 'value'" joined by AND.
        public Items Restrict(string Filter)
        {
            IEnumerable<AppointmentItemClass> result = list;
            // Only Start, End and Subject conditions are read. Text between them, such as OR or
            // NOT, is ignored, so every condition is joined as AND, unlike Outlook's filter
            // syntax.
            foreach (Match m in Regex.Matches(Filter, @"\[(\w+)\]\s*(>=|<=|<>|>|<|=)\s*'([^']*)'"))
            {
                Func<AppointmentItemClass, IComparable> key = Field("[" + m.Groups[1].Value + "]");
                string op = m.Groups[2].Value;
                IComparable value = key == Subject ? (IComparable)m.Groups[3].Value
                    : DateTime.Parse(m.Groups[3].Value, CultureInfo.CurrentCulture);
                result = result.Where(a =>
                {
                    int c = key(a).CompareTo(value);
                    switch (op)
                    {
                        case ">=": return c >= 0;
                        case "<=": return c <= 0;
                        case ">": return c > 0;
                        case "<": return c < 0;
                        case "<>": return c != 0;
                        default: return c == 0;
                    }
                }).ToList();
            }
            return new Items(result);
        }

        private static readonly Func<AppointmentItemClass, IComparable> Subject = a => a.Subject ?? "";

        private static Func<AppointmentItemClass, IComparable> Field(string property)
        {
            switch (property.Trim('[', ']').ToLowerInvariant())
            {
                case "start": return a => a.Start;
                case "end": return a => a.End;
                case "subject": return Subject;
                default: throw new ArgumentException("The property \"" + property + "\" is unknown.");
            }
        }

        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public interface _AppointmentItem
    {
        string Subject { get; set; }
        string Body { get; set; }
        string Location { get; set; }
        DateTime Start { get; set; }
        DateTime End { get; set; }
        int Duration { get; set; }
        void Save();
        void Send();
        void Close(OlInspectorClose SaveMode);
    }

    public interface AppointmentItem : _AppointmentItem { }

    public class AppointmentItemClass : AppointmentItem
    {
        private readonly string folder;
        private string file;

        internal AppointmentItemClass(string folder, string file)
        {
            this.folder = folder;
            this.file = file;
            Start = new DateTime(4501, 1, 1);
            End = Start.AddMinutes(30);
        }

        public string Subject { get; set; }
        public string Body { get; set; }
        public string Location { get; set; }
        private DateTime start, end;
        public DateTime Start { get { return start; } set { start = value.AddTicks(-(value.Ticks % TimeSpan.TicksPerMinute)); } }
        public DateTime End { get { return end; } set { end = value.AddTicks(-(value.Ticks % TimeSpan.TicksPerMinute)); } }

        public int Duration
        {
            get { return (int)(End - Start).TotalMinutes; }
            set { End = Start.AddMinutes(value); }
        }

        public bool Sent { get; private set; }

        internal static AppointmentItemClass Load(string file)
        {
            XElement x = XElement.Load(file);
            var a = new AppointmentItemClass(System.IO.Path.GetDirectoryName(file), file);
            a.Subject = (string)x.Element("Subject");
            a.Body = (string)x.Element("Body");
            a.Location = (string)x.Element("Location");
            a.Start = (DateTime)x.Element("Start");
            a.End = (DateTime)x.Element("End");
            a.Sent = (bool?)x.Element("Sent") ?? false;
            return a;
        }

        public void Save()
        {
            if (file == null) file = System.IO.Path.Combine(folder, Guid.NewGuid().ToString("N") + ".xml");
            var x = new XElement("Appointment");
            if (Subject != null) x.Add(new XElement("Subject", Subject));
            if (Body != null) x.Add(new XElement("Body", Body));
            if (Location != null) x.Add(new XElement("Location", Location));
            x.Add(new XElement("Start", Start), new XElement("End", End), new XElement("Sent", Sent));
            x.Save(file);
        }

        // An appointment without recipients goes nowhere; it is marked sent and kept.
        public void Send()
        {
            Sent = true;
            if (file != null) Save();
        }

        public void Close(OlInspectorClose SaveMode)
        {
            // olPromptForSave neither prompts nor saves in this stub, while Outlook asks the user
            // whether to save or discard the item.
            if (SaveMode == OlInspectorClose.olSave) Save();
        }
    }
}
