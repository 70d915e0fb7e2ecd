/*
 * Connects a calling program to either Google Calendar or the local Outlook calendar, using
 * command-line arguments for input and plain text files for output. Main builds one SchInter_test1
 * from the arguments, whose constructor fills public fields, and then runs a single method chosen
 * by the direction and product numbers. The send methods read those fields to create one
 * appointment. The get methods query a date range and overwrite the same fields for each
 * appointment while building "||"-separated records, and GetCalendars lists the user's own Google
 * calendars. Output goes under belritec13\schedule on the program's drive, to a file named after
 * the last argument: ".DWN" for fetched appointments and ".CAL" for everything else, with a single
 * "*ERROR: " line replacing results on failure.
 */
using System;
using System.Text;
using System.Linq;
using System.IO;
using System.Reflection;


using Google.GData.Calendar;

using Google.GData.Client;

using Google.GData.Extensions;


namespace SchInter
{
    /// <summary>
    /// Entry point only; all the work and nearly all error reporting live in SchInter_test1.
    /// </summary>
    class Program
    {
        static int Main(string[] args)
        {
            try {

                // Argument problems are caught inside the constructor; with fewer than twelve
                // arguments direction stays 0 and no case below matches.
                SchInter_test1 x = new SchInter_test1(args);

                // Direction 1 sends one appointment, 2 fetches appointments in the date range and
                // 3 lists Google calendars; product 1 is Google and 2 is Outlook. Any other number
                // leads only to the closing message.
                switch (x.direction)
                {
                    case 1:
                        if (x.otherProduct == 1) { Console.WriteLine("send to google"); x.SendAppt2Google(); }
                        else if (x.otherProduct == 2) { Console.WriteLine("send to outlook"); x.SendAppt2Outlook(); }
                        break;
                    case 2:
                        if (x.otherProduct == 1) { Console.WriteLine("get from google"); x.GetGoogleAppts(); }
                        else if (x.otherProduct == 2) { Console.WriteLine("get from outlook"); x.getOutlookAppts(); }
                        break;
                    case 3:
                        // This case ignores otherProduct and always talks to Google, using only
                        // the user name and password fields.
                        Console.WriteLine("about to run get calendars");
                        x.GetCalendars();
                        Console.WriteLine("done with get calendars");
                        break;
                }

                Console.WriteLine("adios");
                                    
            }
            catch (Exception err)
            {
                // The worker methods already turn their own failures into a result file, so only
                // errors raised outside them land here, and they reach the console only.
                Console.WriteLine(err.Message.ToString());
            }//~try
            
            
            // The exit code is 0 on every path, so a caller learns of failure only from an
            // "*ERROR: " line in the result file.
            return 0;
        }//~Main
    }

    /// <summary>
    /// Holds one request's values in public fields. The get methods reuse these fields as scratch
    /// space for each appointment, so after a fetch they hold the last appointment read, not the
    /// original arguments.
    /// </summary>
    class SchInter_test1
    {
        /// <summary>
        /// Status value of a canceled Google event. Entries with this status are skipped, which
        /// matters because the query also asks for deleted entries.
        /// </summary>
        const string CANCELED_VALUE = "http://schemas.google.com/g/2005#event.canceled";
        public String applicationDriveLetter;
        /// <summary>
        /// Shared by GetGoogleAppts and SendAppt2Google; RetrievingOwnGoogleCalendars builds its
        /// own service instead.
        /// </summary>
        public CalendarService service = new CalendarService("My Google Calendar Service");
        public int direction, otherProduct;
        /// <summary>
        /// Dates stay as MMDDYYYY strings and times as HHMM strings, and every method slices them
        /// by fixed character positions instead of parsing a format.
        /// </summary>
        public String title, description, location, starttime, startdate, endtime, enddate, userName, password, BelritecUser;


        /// <summary>
        /// Arguments in order: direction, product, title, description, location, start time, start
        /// date, end time, end date, user name, password, BelritecUser. Dates are MMDDYYYY and times
        /// are HHMM, 24-hour.
        /// </summary>
        public SchInter_test1(string[] theargs) {
            // If reading the arguments fails, fields set before the failure keep their values and
            // the rest stay null or 0. If the failure comes before BelritecUser is assigned, that
            // name is null and concatenates as empty, so the error file is named just ".CAL".
            try
            {
                //grab drive information
                applicationDriveLetter = Path.GetPathRoot(Assembly.GetExecutingAssembly().Location);
                // The root of the program's drive is kept. Every output path is that root plus
                // belritec13\schedule\.
                Console.WriteLine("applicationDriveLetter = " + applicationDriveLetter);

                //check and assign 
                if (theargs.Length > 11)
                {
                    // Exactly twelve arguments are read; extra ones are ignored. Convert.ToInt32
                    // throws on non-numeric text, which jumps to the catch below.
                    direction = Convert.ToInt32(theargs[0]);
                    otherProduct = Convert.ToInt32(theargs[1]);
                    title = theargs[2];
                    description = theargs[3];
                    location = theargs[4];
                    starttime = theargs[5];
                    startdate = theargs[6];
                    endtime = theargs[7];
                    enddate = theargs[8];
                    userName = theargs[9];
                    password = theargs[10];
                    BelritecUser = theargs[11];
                }//~if(args
            }//~try
            catch (Exception er)
            {
                try
                {
                    // A new StreamWriter replaces any existing file of this name. If even this
                    // write fails, the message goes only to the console.
                    using (StreamWriter x = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".CAL")))
                    {
                        x.Write("*ERROR: " + er.Message.ToString());
                    }//~using
                }
                catch (Exception q)
                {
                    Console.WriteLine(q.Message.ToString());
                }
            }//~catch

        }//~SchInter_test1(

        /// <summary>
        /// Fetches Google events between the start and end dates and writes one record per live
        /// event to the ".DWN" file. The file is written only after every entry has been read, so a
        /// failure part way through leaves just the error line.
        /// </summary>
        public void GetGoogleAppts()
        {
            try
            {
                double duration;
                string writetext;
                StringBuilder sb = new StringBuilder();
                // An empty user name skips login, and the query then runs without credentials
                // being set on the shared service.
                if (userName != null && userName.Length > 0)
                {
                    this.service.setUserCredentials(userName, password);
                }//~if(null

                // specify the query to find the events
                Uri feedUri = new Uri("http://www.google.com/calendar/feeds/default/private/full");

                EventQuery query = new EventQuery(feedUri.ToString());

                string year, month, day;
                //Create date variable for the query range
                year = startdate.Substring(4, 4);
                // MMDDYYYY slicing: characters 0–1 are the month, 2–3 the day and 4–7 the year. A
                // string shorter than eight characters makes Substring throw.
                month = startdate.Substring(0, 2);
                day = startdate.Substring(2, 2);
                // The range opens at midnight on the start date and, below, closes at 23:59 on the
                // end date, so both days are covered.
                query.StartTime = new DateTime(Convert.ToInt32(year), Convert.ToInt32(month), Convert.ToInt32(day), 0, 0, 0, 0);

                //Create the end date as end date is 
                year = enddate.Substring(4, 4);
                month = enddate.Substring(0, 2);
                day = enddate.Substring(2, 2);
                query.EndTime = new DateTime(Convert.ToInt32(year), Convert.ToInt32(month), Convert.ToInt32(day), 23, 59, 0, 0);

                //Kicks over to the expander mode for recurring events
                query.SingleEvents = true;

                // With SingleEvents set, recurring events come back as separate instances. Their
                // expansion window runs from the start date to one year after today, set apart
                // from EndTime.
                query.RecurrenceStart = query.StartTime.Date;
                query.RecurrenceEnd = DateTime.Today.AddYears(1);

                //max results to retrieve
                query.NumberToRetrieve = 500;

                // have the results sorted by starttime
                query.SortOrder = CalendarSortOrder.ascending;

                //Sort Order and Delted entries
                query.ExtraParameters = "orderby=starttime&showdeleted=true";

                Console.WriteLine("URI: " + query.Uri.ToString());
                Console.WriteLine("First Pause Point  " + query.RecurrenceEnd.ToLongDateString());

                // Send the request and receive the response:
                EventFeed myfeed = service.Query(query);
                // At most 500 entries are requested, sorted by start time. Deleted entries are
                // included and are filtered out by status below.
                Console.WriteLine("myfeed created myfeed.count = " + myfeed.Entries.Count().ToString());
                foreach (EventEntry entry in myfeed.Entries)
                {
                    //test for cancelled events
                    if (entry.Status.Value != CANCELED_VALUE)
                    {
                        // Each kept entry overwrites the instance fields, so after the loop those
                        // fields hold the last event's values.
                        title = entry.Title.Text;
                        Console.WriteLine("title = " + title);

                        if (entry.Locations != null)
                        {
                            // Only the first location of the entry is used.
                            location = entry.Locations[0].ValueString;
                        }//~if
                        else
                        {
                            location = "";
                        }//~else
                        Console.WriteLine("location = " + location);

                        description = entry.Content.Content;
                        Console.WriteLine("Desc = " + description);

                        if (entry.Times != null)
                        {
                            Console.WriteLine("setting startTime");
                            Console.WriteLine("times count = " + entry.Times.Count().ToString());
                            Console.WriteLine("times count = " + entry.Summary.Text);
                            // Hours and minutes are zero-padded to two digits, so 9:05 becomes
                            // "0905", matching the HHMM input form.
                            starttime = entry.Times[0].StartTime.Hour.ToString("00") + entry.Times[0].StartTime.Minute.ToString("00");
                            Console.WriteLine("starttime = " + starttime);
                        }//~if(null

                        // All time values come from the first When of the entry.
                        endtime = entry.Times[0].EndTime.Hour.ToString("00") + entry.Times[0].EndTime.Minute.ToString("00");
                        Console.WriteLine("endtime = " + endtime);

                        // The same padding produces MMDDYYYY; a single-digit month such as 3
                        // becomes "03".
                        startdate = entry.Times[0].StartTime.Month.ToString("00") + entry.Times[0].StartTime.Day.ToString("00") + entry.Times[0].StartTime.Year.ToString("0000");
                        Console.WriteLine("startdate = " + startdate);

                        enddate = entry.Times[0].EndTime.Month.ToString("00") + entry.Times[0].EndTime.Day.ToString("00") + entry.Times[0].EndTime.Year.ToString("0000");
                        Console.WriteLine("enddate = " + enddate);

                        // calc in mins
                        duration = (entry.Times[0].EndTime - entry.Times[0].StartTime).TotalMinutes;

                        //write it out and get ready for the next entry
                        writetext = title + "||" + description + "||" + location + "||" + starttime + "||" + startdate + "||" + duration + "!!\r\n";
                        // Record layout is title||description||location||HHMM||MMDDYYYY||minutes,
                        // then "!!" and CRLF; the end time and end date are not included. For
                        // example, an event from 09:30 to 11:00 gives a duration of 90.
                        Console.WriteLine(writetext);
                        
                        sb.Append(writetext);
                                                


                    }//~if(entry.Status.Value
                    else
                    {
                        // Canceled entries are only logged and produce no record.
                        Console.WriteLine("We Cancelled " + entry.Title.Text);
                    }//~else 
                }//~for each

                //file write
                using (StreamWriter swResults = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".DWN")))
                {
                    // The whole buffer is written at once, replacing any earlier .DWN file; with
                    // no live events the file is created empty.
                    swResults.Write(sb);
                }//using
            }//~try
            catch (Exception er)
            {
                try
                {
                    // On failure the same .DWN name receives only "*ERROR: " and the message,
                    // replacing any earlier results.
                    using (StreamWriter x = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".DWN")))
                    {
                        x.Write("*ERROR: " + er.Message.ToString());
                    }//~using
                }
                catch (Exception q)
                {
                    Console.WriteLine(q.Message.ToString());
                }
            }//~catch

        }//~GetGoogleAppts(
        /// <summary>
        /// Reads the default Outlook calendar and writes records to .DWN in the same layout as
        /// GetGoogleAppts, except the last field is Outlook's own duration. The file is still
        /// written, empty, when nothing matches.
        /// </summary>
        public void getOutlookAppts()
        {

            StringBuilder sb = new StringBuilder();

            try
            {
                            
                // create outlook objects
                Microsoft.Office.Interop.Outlook.Application objApp = null;
                Microsoft.Office.Interop.Outlook.Folder objCalendar;
                objApp = new Microsoft.Office.Interop.Outlook.Application();
                // Outlook is automated through COM, and the calendar read is the session's default
                // calendar folder.
                objCalendar = objApp.Session.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar) as Microsoft.Office.Interop.Outlook.Folder;
                Console.WriteLine("setting dates");

                //Create date variable for the query range
                DateTime begin = new DateTime();
                DateTime end = new DateTime();
                string year, month, day;
                year = startdate.Substring(4, 4);
                month = startdate.Substring(0, 2);
                day = startdate.Substring(2, 2);
                // Same range rule as the Google path: midnight on the start date through 23:59 on
                // the end date.
                begin = new DateTime(Convert.ToInt32(year), Convert.ToInt32(month), Convert.ToInt32(day), 0, 0, 0, 0);

                //Create the end date as end date is 
                year = enddate.Substring(4, 4);
                month = enddate.Substring(0, 2);
                day = enddate.Substring(2, 2);
                end = new DateTime(Convert.ToInt32(year), Convert.ToInt32(month), Convert.ToInt32(day), 23, 59, 0, 0);



                Console.WriteLine("getting items");
                // GetAppointmentsInRange may pull the end of the range back when too many items
                // match, so records can stop before the requested end date.
                Microsoft.Office.Interop.Outlook.Items myAppts = GetAppointmentsInRange(objCalendar, begin, end);
                Console.WriteLine("Items got");
                Console.WriteLine("range appts = " + (myAppts != null ? myAppts.Count : 0));
                if (myAppts != null)
                {

                    double duration;
                    string writetext;

                    foreach (Microsoft.Office.Interop.Outlook._AppointmentItem theAppt in myAppts)
                    {

                        Console.WriteLine("~~~found one  ");

                        title = theAppt.Subject;
                        Console.WriteLine(title);

                        if (theAppt.Location != null)
                        {
                            location = theAppt.Location.ToString();
                        }//~if
                        else
                        {
                            location = "";
                        }//~else

                        Console.WriteLine("get body");
                        description = theAppt.Body;    //long
                        Console.WriteLine("done with body");
                        // Start time and date are padded to HHMM and MMDDYYYY, as in the Google
                        // path.
                        starttime = theAppt.Start.Hour.ToString("00") + theAppt.Start.Minute.ToString("00");
                        Console.WriteLine("got start time");
                        startdate = theAppt.Start.Month.ToString("00") + theAppt.Start.Day.ToString("00") + theAppt.Start.Year.ToString("0000");

                        Console.WriteLine("calc duration");
                        // Outlook's Duration is already in minutes, so no subtraction is needed
                        // here.
                        duration = theAppt.Duration;

                        writetext = title + "||" + description + "||" + location + "||" + starttime + "||" + startdate + "||" + duration + "!!\r\n";
                        Console.WriteLine(writetext);
                        sb.Append(writetext);
                        // Closing with olDiscard drops any unsaved change to the item instead of
                        // saving it.
                        theAppt.Close(Microsoft.Office.Interop.Outlook.OlInspectorClose.olDiscard);
                    }//for each

                }//~if null
                Console.WriteLine("write it out to " + Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".DWN"));
                //write it
                using (StreamWriter swResults = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".DWN")))
                {
                    swResults.Write(sb);
                }//using


            }//~try
            catch (Exception er)
            {
                Console.WriteLine("*****ERROR*******");
                try
                {
                    // Outlook and parsing failures both end here and write the error line to .DWN.
                    using (StreamWriter x = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".DWN")))
                    {
                        x.Write("*ERROR: " + er.Message.ToString());
                    }//~using
                }
                catch (Exception q)
                {
                    Console.WriteLine(q.Message.ToString());
                }//~catch
            }//~catch
        }//~getOutlookAppts(

        /// <summary>
        /// Returns the Restrict result for appointments that start on or after startTime and end on
        /// or before endTime, or null when nothing matches. While a pass counts
        /// more than 200 items, the end of the range is pulled back 30 days and the query runs
        /// again.
        /// </summary>
        Microsoft.Office.Interop.Outlook.Items GetAppointmentsInRange(Microsoft.Office.Interop.Outlook.Folder folder, DateTime startTime, DateTime endTime)
        {
            // Keeps the set from the most recent pass; that set is what the method returns after
            // the loop.
            Microsoft.Office.Interop.Outlook.Items retItems = null;
            int additemcount;
            do
            {
                additemcount = 0;
                // Filter dates use the "g" format, which is the current culture's short date
                // followed by its short time.
                string filter = "[Start] >= '"
                    + startTime.ToString("g") + "' AND [End] <= '"
                    + endTime.ToString("g") + "'";
                try
                {

                    // Items is taken fresh from the folder on each pass, so the new filter applies
                    // to the whole calendar and not to the previous result.
                    Microsoft.Office.Interop.Outlook.Items items = folder.Items;
                    
                    // Recurring appointments are expanded into occurrences, and the set is ordered
                    // by Start.
                    items.IncludeRecurrences = true;
                    items.Sort("[Start]");
                    retItems = items.Restrict(filter);
                    Console.WriteLine(items.Count); 
                    Console.WriteLine("filter = " + filter); 
                    // A pass that matches nothing returns null at once, even after an earlier pass
                    // found items.
                    if (retItems.Count == 0)
                    {
                        return null;
                    }//~if

                    // Walking the set counts the items that decide whether another pass runs. For
                    // example, 260 items pull the end back 30 days; a second pass with 180 stops
                    // the loop, and that set is returned.
                    foreach (Microsoft.Office.Interop.Outlook.AppointmentItem app in retItems)
                    {
                        //do nada but count
                        additemcount++;
                        
                        
                    }//~foreach


                }
                catch
                {
                    // An Outlook failure goes on to the caller, which writes it as the "*ERROR:"
                    // line of the result file.
                    throw;
                }//~try&catch

                // The end moves back even on the final pass, but the returned set was already
                // taken before this step.
                endTime = endTime.Subtract(new TimeSpan(30, 0, 0, 0));


            } while (additemcount > 200);

            if (retItems.Count > 0)
            {
                return retItems;
            }//~if
            else
            {
                return null;
            }//~else
        }//GetAppointmentsInRange(
        /// <summary>
        /// Creates one Outlook appointment from the argument fields. Success writes no file; only a
        /// failure writes "*ERROR: " to .CAL.
        /// </summary>
        public void SendAppt2Outlook()
        {
            try
            {

                Microsoft.Office.Interop.Outlook.Application objApp = null;
                Microsoft.Office.Interop.Outlook.AppointmentItem apptItem = null;
                objApp = new Microsoft.Office.Interop.Outlook.Application();
                apptItem = objApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem) as Microsoft.Office.Interop.Outlook.AppointmentItem;

                apptItem.Subject = title;

                apptItem.Body = description;

                apptItem.Location = location;

                string year, month, day;

                year = startdate.Substring(4, 4);
                month = startdate.Substring(0, 2);
                day = startdate.Substring(2, 2);
                // The start combines the sliced date with the HHMM time, so "0930" gives hour 9,
                // minute 30. An hour above 23 or a minute above 59 makes DateTime throw, which
                // ends in the .CAL error file.
                apptItem.Start = new DateTime(Convert.ToInt32(year), Convert.ToInt32(month), Convert.ToInt32(day), Convert.ToInt32(starttime.Substring(0, 2)), Convert.ToInt32(starttime.Substring(2, 2)), 0, 0);

                //Create the end date as end date is 
                year = enddate.Substring(4, 4);
                month = enddate.Substring(0, 2);
                day = enddate.Substring(2, 2);
                apptItem.End = new DateTime(Convert.ToInt32(year), Convert.ToInt32(month), Convert.ToInt32(day), Convert.ToInt32(endtime.Substring(0, 2)), Convert.ToInt32(endtime.Substring(2, 2)), 0, 0);

                // Save stores the item in the calendar before Send is called on it.
                apptItem.Save();

                apptItem.Send();

                Console.WriteLine("Done sending appt");

            }//~try
            catch (Exception er)
            {
                try
                {
                    using (StreamWriter x = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".CAL")))
                    {
                        x.Write("*ERROR: " + er.Message.ToString());
                    }//~using
                }
                catch (Exception q)
                {
                    Console.WriteLine(q.Message.ToString());
                }
            }//~catch

        }//~SendAppt2Outlook(

        /// <summary>
        /// Builds one Google event with a single location and a single start/end pair, then inserts
        /// it into the default private calendar feed. All date and time parsing happens before
        /// login and the network call, so malformed input fails without contacting the service.
        /// </summary>
        public void SendAppt2Google()
        {
            try
            {
                EventEntry entry = new EventEntry();
                entry.Title.Text = title;
                entry.Content.Content = description;
                Where eventLocation = new Where();
                eventLocation.ValueString = location;
                entry.Locations.Add(eventLocation);

                string year, month, day, endyear, endmonth, endday;

                year = startdate.Substring(4, 4);
                month = startdate.Substring(0, 2);
                day = startdate.Substring(2, 2);
                //Create the end date as end date is 
                endyear = enddate.Substring(4, 4);
                endmonth = enddate.Substring(0, 2);
                endday = enddate.Substring(2, 2);
                // The end is built before the start, but both use the same fixed-position slicing
                // as the other methods.
                DateTime endDateTime = new DateTime(Convert.ToInt32(endyear), Convert.ToInt32(endmonth), Convert.ToInt32(endday), Convert.ToInt32(endtime.Substring(0, 2)), Convert.ToInt32(endtime.Substring(2, 2)), 0, 0);
                DateTime startDateTime = new DateTime(Convert.ToInt32(year), Convert.ToInt32(month), Convert.ToInt32(day), Convert.ToInt32(starttime.Substring(0, 2)), Convert.ToInt32(starttime.Substring(2, 2)), 0, 0);
                When eventTime = new When(startDateTime, endDateTime);
                entry.Times.Add(eventTime);

                // Credentials are set only when a user name is given, as in GetGoogleAppts.
                if (userName != null && userName.Length > 0)
                {
                    this.service.setUserCredentials(userName, password);
                }//~if(null

                Uri postUri = new Uri("http://www.google.com/calendar/feeds/default/private/full");
                // The cast expects the service's request factory to be a GDataGAuthRequestFactory;
                // any other type throws InvalidCastException and takes the .CAL error path.
                GDataGAuthRequestFactory factory = (GDataGAuthRequestFactory) service.RequestFactory;
                factory.CreateRequest(GDataRequestType.Insert, postUri);
                // Send the request and receive the response:
                AtomEntry insertedEntry = service.Insert(postUri, entry);

            }//~try
            catch (Exception er)
            {
                try
                {
                    using (StreamWriter x = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".CAL")))
                    {
                        x.Write("*ERROR: " + er.Message.ToString());
                    }//~using
                }
                catch (Exception q)
                {
                    Console.WriteLine(q.Message.ToString());
                }
            }//~catch

        }//~SendAppt2Google(

        /// <summary>
        /// Uses its own CalendarService and always sets credentials, even when the user name is
        /// empty. The owncalendars feed lists only calendars the user owns, and exceptions are not
        /// caught here, so they reach GetCalendars.
        /// </summary>
        private CalendarFeed RetrievingOwnGoogleCalendars()
        {

            Console.WriteLine("Starting from cal_feed");
            CalendarService cal_service = new CalendarService("SchInter");

            cal_service.setUserCredentials(userName, password);

            CalendarQuery cal_query = new CalendarQuery(@"http://www.google.com/calendar/feeds/default/owncalendars/full");
            
            CalendarFeed cal_resultFeed = cal_service.Query(cal_query);

            return cal_resultFeed;

        }//~RetrieveingOwnGoogleCalendars
        /// <summary>
        /// Writes one line per owned calendar, in the form title||id, to the .CAL file, or the
        /// error line if anything fails.
        /// </summary>
        public void GetCalendars()
        {

            try
            {
                // The local title hides the field of the same name, so listing calendars leaves
                // the instance fields untouched.
                string writetext, title, id;
                StringBuilder sb = new StringBuilder();

                CalendarFeed feed = RetrievingOwnGoogleCalendars();

                foreach (CalendarEntry entry in feed.Entries)
                {

                    title = entry.Title.Text;
                    // The id is everything after the last "/" of the entry's self link; a link
                    // ending ".../full/abc123" gives "abc123". If there is no "/", LastIndexOf
                    // returns -1 and the whole string is kept.
                    id = entry.SelfUri.ToString().Substring(entry.SelfUri.ToString().LastIndexOf("/") + 1);
                    writetext = title + "||" + id + "\r\n";

                    sb.Append(writetext);

                    //strip id from uri after last "/"
                    //simple enough string.substring 

                }//~foreach

                // Replaces any earlier .CAL file; each line ends in CRLF, with no "!!" marker as
                // in the appointment records.
                using (StreamWriter swResults = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".CAL")))
                {
                    Console.WriteLine(sb);//just for debugging
                    swResults.AutoFlush = true;
                    swResults.Write(sb);
                    swResults.Close();
                }//using



            }//~try
            catch (Exception er)
            {
                try
                {
                    // Failures from the feed query or from writing land here as the single error
                    // line in .CAL.
                    using (StreamWriter x = new StreamWriter(Path.Combine(applicationDriveLetter, "belritec13", "schedule", BelritecUser + ".CAL")))
                    {
                        x.Write("*ERROR: " + er.Message.ToString());
                    }//~using
                }
                catch (Exception q)
                {
                    Console.WriteLine(q.Message.ToString());
                }
            }//~catch


        }//~GetCalendars(
    }//~class
}//~namespace
