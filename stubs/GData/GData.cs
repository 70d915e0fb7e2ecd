// Stand-in for Google's GData client for Calendar (namespaces Google.GData.Client, .Calendar and
// .Extensions), the retired Calendar data API signed in with a user name and password. There is no
// network here: the "server" is a local folder, GDATA_STANDIN_FOLDER, else GDataStandIn in the local
// application data. In it:
//   accounts.txt                          one "user|password" line an account; any other user name or
//                                         password is refused ("Invalid credentials")
//   <user>/<calendar id>/title.txt        a calendar's title (its id when there is none); the user's
//                                         default calendar has the user name as its id
//   <user>/<calendar id>/<event id>.xml   one event: title, content, status, where and when
// Feeds: http://www.google.com/calendar/feeds/<default or calendar id>/private/full (events) and
// http://www.google.com/calendar/feeds/default/owncalendars/full (the user's own calendars).
// Only what its callers use is here. The store holds single events only (nothing writes a
// recurrence), so expanding recurring events (SingleEvents, Recurrence*) gives each event itself.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Authentication;
using System.Xml;
using System.Xml.Linq;
using Google.GData.Calendar;
using Google.GData.Extensions;

namespace Google.GData.Client
{
    public class AtomTextConstruct
    {
        public string Text { get; set; }
    }

    public class AtomContent
    {
        public string Content { get; set; }
    }

    public class AtomUri
    {
        readonly string uri;
        public AtomUri(string uri) { this.uri = uri; }
        public override string ToString() { return uri; }
    }

    public class AtomEntry
    {
        public AtomTextConstruct Title { get; } = new AtomTextConstruct();
        public AtomContent Content { get; } = new AtomContent();
        public AtomTextConstruct Summary { get; } = new AtomTextConstruct();
        public AtomUri SelfUri { get; set; }
    }

    public class AtomFeed
    {
        public List<AtomEntry> Entries { get; } = new List<AtomEntry>();
    }

    public enum GDataRequestType { Query, Insert }

    /// <summary>A feed address and the parameters of a query on it.</summary>
    public class FeedQuery
    {
        readonly string baseUri;
        public FeedQuery(string baseUri) { this.baseUri = baseUri; }
        public int NumberToRetrieve { get; set; }
        /// <summary>More "name=value" parameters joined by "&amp;".</summary>
        public string ExtraParameters { get; set; }

        protected virtual IEnumerable<string> Parameters()
        {
            if (NumberToRetrieve > 0) yield return "max-results=" + NumberToRetrieve;
        }

        internal Dictionary<string, string> Extra()
        {
            return (ExtraParameters ?? "").Split(new[] { '&' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(p => p.Split(new[] { '=' }, 2))
                .ToDictionary(p => p[0].ToLowerInvariant(), p => p.Length > 1 ? Uri.UnescapeDataString(p[1]) : "");
        }

        public Uri Uri
        {
            get
            {
                var q = Parameters().ToList();
                if (!string.IsNullOrEmpty(ExtraParameters)) q.Add(ExtraParameters);
                return new Uri(q.Count == 0 ? baseUri : baseUri + "?" + string.Join("&", q));
            }
        }
    }

    /// <summary>Makes the requests of one service with the credentials it was given.</summary>
    public class GDataGAuthRequestFactory
    {
        internal string User, Password;

        public GDataRequest CreateRequest(GDataRequestType type, Uri uriTarget)
        {
            return new GDataRequest(type, uriTarget, User, Password);
        }
    }

    /// <summary>One request to the store: signs in and finds the calendar or account its address names.</summary>
    public class GDataRequest
    {
        public GDataRequestType Type { get; }
        public Uri TargetUri { get; }
        readonly string user, password;

        internal GDataRequest(GDataRequestType type, Uri target, string user, string password)
        {
            Type = type;
            TargetUri = target;
            this.user = user;
            this.password = password;
        }

        internal static string Root
        {
            get
            {
                var root = Environment.GetEnvironmentVariable("GDATA_STANDIN_FOLDER");
                return string.IsNullOrEmpty(root) ? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GDataStandIn") : root;
            }
        }

        /// <summary>The signed-in user's folder; refuses credentials that accounts.txt does not hold.</summary>
        internal string Account()
        {
            if (string.IsNullOrEmpty(user)) throw new AuthenticationException("Unauthorized: no user credentials were given");
            var accounts = Path.Combine(Root, "accounts.txt");
            var known = File.Exists(accounts) && File.ReadAllLines(accounts)
                .Select(l => l.Split(new[] { '|' }, 2))
                .Any(a => a.Length == 2 && string.Equals(a[0].Trim(), user, StringComparison.OrdinalIgnoreCase) && a[1] == password);
            if (!known) throw new AuthenticationException("Invalid credentials");
            return Path.Combine(Root, user.ToLowerInvariant());
        }

        /// <summary>The feed's path after "feeds/": calendar id (or "default"), visibility, projection.</summary>
        internal string[] Feed()
        {
            var parts = TargetUri.AbsolutePath.Split('/').Select(Uri.UnescapeDataString).ToList();
            var at = parts.IndexOf("feeds");
            if (at < 0 || parts.Count < at + 4) throw new GDataRequestException("Not found: " + TargetUri.GetLeftPart(UriPartial.Path));
            return parts.Skip(at + 1).Take(parts.Count - at - 1).ToArray();
        }

        /// <summary>The folder of the calendar whose events feed this request names.</summary>
        internal string Calendar(bool create)
        {
            var account = Account();
            var feed = Feed();
            if (feed[1] != "private" || feed[2] != "full") throw new GDataRequestException("Not found: " + TargetUri.GetLeftPart(UriPartial.Path));
            var isDefault = feed[0] == "default" || string.Equals(feed[0], user, StringComparison.OrdinalIgnoreCase);
            var folder = Path.Combine(account, isDefault ? user.ToLowerInvariant() : feed[0]);
            if (!isDefault && !Directory.Exists(folder)) throw new GDataRequestException("Not found: calendar " + feed[0]);
            if (create) Directory.CreateDirectory(folder);
            return folder;
        }
    }

    public class GDataRequestException : Exception
    {
        public GDataRequestException(string message) : base(message) { }
    }
}

namespace Google.GData.Extensions
{
    public class Where
    {
        public string ValueString { get; set; }
    }

    public class When
    {
        public When(DateTime start, DateTime end)
        {
            StartTime = start;
            EndTime = end;
        }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
    }
}

namespace Google.GData.Calendar
{
    using Google.GData.Client;

    public enum CalendarSortOrder { ascending, descending }

    public class EventEntry : AtomEntry
    {
        public const string Confirmed = "http://schemas.google.com/g/2005#event.confirmed";
        public const string Canceled = "http://schemas.google.com/g/2005#event.canceled";

        public class EventStatus
        {
            public string Value { get; set; }
        }

        public EventStatus Status { get; set; } = new EventStatus { Value = Confirmed };
        public List<Where> Locations { get; } = new List<Where>();
        public List<When> Times { get; } = new List<When>();

        const string Stamp = "yyyy-MM-dd'T'HH:mm:ss";

        internal DateTime Start { get { return Times.Count > 0 ? Times[0].StartTime : DateTime.MinValue; } }
        internal DateTime End { get { return Times.Count > 0 ? Times[0].EndTime : DateTime.MinValue; } }

        internal void Save(string file)
        {
            var x = new XElement("event", new XAttribute("status", Status.Value ?? Confirmed),
                new XElement("title", Title.Text ?? ""), new XElement("content", Content.Content ?? ""),
                Locations.Select(w => new XElement("where", new XAttribute("valueString", w.ValueString ?? ""))),
                Times.Select(t => new XElement("when", new XAttribute("startTime", t.StartTime.ToString(Stamp, CultureInfo.InvariantCulture)),
                    new XAttribute("endTime", t.EndTime.ToString(Stamp, CultureInfo.InvariantCulture)))));
            if (Summary.Text != null) x.Add(new XElement("summary", Summary.Text));
            using (var w = XmlWriter.Create(file, new XmlWriterSettings { Indent = true, NewLineHandling = NewLineHandling.Entitize }))
                x.Save(w);
        }

        internal static EventEntry Load(string file, string feedUri)
        {
            var x = XElement.Load(file);
            var e = new EventEntry { SelfUri = new AtomUri(feedUri + "/" + Path.GetFileNameWithoutExtension(file)) };
            e.Status.Value = (string)x.Attribute("status") ?? Confirmed;
            e.Title.Text = (string)x.Element("title");
            e.Content.Content = (string)x.Element("content");
            e.Summary.Text = (string)x.Element("summary");
            e.Locations.AddRange(x.Elements("where").Select(w => new Where { ValueString = (string)w.Attribute("valueString") }));
            // The server gives every event a place, empty when none was given.
            if (e.Locations.Count == 0) e.Locations.Add(new Where { ValueString = "" });
            e.Times.AddRange(x.Elements("when").Select(w => new When(
                DateTime.ParseExact((string)w.Attribute("startTime"), Stamp, CultureInfo.InvariantCulture),
                DateTime.ParseExact((string)w.Attribute("endTime"), Stamp, CultureInfo.InvariantCulture))));
            return e;
        }
    }

    public class CalendarEntry : AtomEntry { }

    public class EventFeed : AtomFeed { }

    public class CalendarFeed : AtomFeed { }

    /// <summary>A query of an events feed: events that overlap [StartTime, EndTime).</summary>
    public class EventQuery : FeedQuery
    {
        public EventQuery(string baseUri) : base(baseUri) { }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        public bool SingleEvents { get; set; }
        public DateTime RecurrenceStart { get; set; }
        public DateTime RecurrenceEnd { get; set; }
        public CalendarSortOrder SortOrder { get; set; }

        static string Stamp(DateTime t) { return Uri.EscapeDataString(t.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture)); }

        protected override IEnumerable<string> Parameters()
        {
            if (StartTime != default(DateTime)) yield return "start-min=" + Stamp(StartTime);
            if (EndTime != default(DateTime)) yield return "start-max=" + Stamp(EndTime);
            if (SingleEvents) yield return "singleevents=true";
            if (RecurrenceStart != default(DateTime)) yield return "recurrence-expansion-start=" + Stamp(RecurrenceStart);
            if (RecurrenceEnd != default(DateTime)) yield return "recurrence-expansion-end=" + Stamp(RecurrenceEnd);
            foreach (var p in base.Parameters()) yield return p;
            yield return "sortorder=" + SortOrder;
        }
    }

    public class CalendarQuery : FeedQuery
    {
        public CalendarQuery(string baseUri) : base(baseUri) { }
    }

    public class CalendarService
    {
        public CalendarService(string applicationName) { ApplicationName = applicationName; }

        public string ApplicationName { get; }
        public GDataGAuthRequestFactory RequestFactory { get; } = new GDataGAuthRequestFactory();

        public void setUserCredentials(string username, string password)
        {
            RequestFactory.User = username;
            RequestFactory.Password = password;
        }

        /// <summary>Keeps the event in the calendar the feed names and gives it back with its address.</summary>
        public EventEntry Insert(Uri feedUri, EventEntry entry)
        {
            var folder = RequestFactory.CreateRequest(GDataRequestType.Insert, feedUri).Calendar(true);
            var id = Guid.NewGuid().ToString("N");
            entry.Save(Path.Combine(folder, id + ".xml"));
            entry.SelfUri = new AtomUri(feedUri.GetLeftPart(UriPartial.Path) + "/" + id);
            return entry;
        }

        /// <summary>The events of the feed's calendar in the query's range: canceled ones only with
        /// showdeleted=true, by start time with orderby=starttime (else as last changed), in the sort
        /// order, at most NumberToRetrieve.</summary>
        public EventFeed Query(EventQuery query)
        {
            var request = RequestFactory.CreateRequest(GDataRequestType.Query, query.Uri);
            var folder = request.Calendar(false);
            var extra = query.Extra();
            string value;
            var showDeleted = extra.TryGetValue("showdeleted", out value) && value == "true";
            var byStart = extra.TryGetValue("orderby", out value) && value == "starttime";
            var feedUri = query.Uri.GetLeftPart(UriPartial.Path);

            var files = Directory.Exists(folder) ? new DirectoryInfo(folder).GetFiles("*.xml") : new FileInfo[0];
            var events = files.OrderBy(f => f.LastWriteTimeUtc).Select(f => EventEntry.Load(f.FullName, feedUri))
                .Where(e => showDeleted || e.Status.Value != EventEntry.Canceled)
                .Where(e => query.StartTime == default(DateTime) || e.End > query.StartTime)
                .Where(e => query.EndTime == default(DateTime) || e.Start < query.EndTime);
            if (byStart) events = events.OrderBy(e => e.Start);
            var list = events.ToList();
            if (query.SortOrder == CalendarSortOrder.descending) list.Reverse();
            if (query.NumberToRetrieve > 0) list = list.Take(query.NumberToRetrieve).ToList();

            var feed = new EventFeed();
            feed.Entries.AddRange(list);
            return feed;
        }

        /// <summary>The own-calendars feed: the user's calendars, the default one first.</summary>
        public CalendarFeed Query(CalendarQuery query)
        {
            var request = RequestFactory.CreateRequest(GDataRequestType.Query, query.Uri);
            var account = request.Account();
            var feed = request.Feed();
            if (feed[0] != "default" || feed[1] != "owncalendars" || feed[2] != "full") throw new GDataRequestException("Not found: " + query.Uri.GetLeftPart(UriPartial.Path));
            var own = RequestFactory.User.ToLowerInvariant();
            var ids = new[] { own }.Concat((Directory.Exists(account) ? Directory.GetDirectories(account) : new string[0])
                .Select(Path.GetFileName).Where(d => d != own).OrderBy(d => d, StringComparer.Ordinal));
            var result = new CalendarFeed();
            var feedUri = query.Uri.GetLeftPart(UriPartial.Path);
            foreach (var id in ids)
            {
                var titleFile = Path.Combine(account, id, "title.txt");
                var entry = new CalendarEntry { SelfUri = new AtomUri(feedUri + "/" + Uri.EscapeDataString(id)) };
                entry.Title.Text = File.Exists(titleFile) ? File.ReadAllText(titleFile).Trim() : id;
                result.Entries.Add(entry);
            }
            return result;
        }
    }
}
