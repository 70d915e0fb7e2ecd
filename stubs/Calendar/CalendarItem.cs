// Stand-in for the third-party "Windows Forms Calendar" control: an appointment on the calendar,
// holding the appts.sch record's fields (009's Appointment) besides its dates and colour.
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.Calendar
{
    public class CalendarItem
    {
        public CalendarItem(Calendar calendar)
        {
            Calendar = calendar;
            BackgroundColor = Color.Empty;
        }

        /// <summary>An item holding the fields of one appts.sch record.</summary>
        public CalendarItem(Calendar calendar, Appointment appt) : this(calendar)
        {
            preparer = appt.preparer; apptType = appt.apptType; firstName = appt.firstName;
            lastName = appt.lastName; companyName = appt.companyName; clientStat = appt.clientStat;
            sSN = appt.ssn; phoneDay = appt.phoneDay; eXTDay = appt.extDay; phoneEve = appt.phoneEve;
            eXTEve = appt.extEve; phoneCell = appt.phoneCell; comment = appt.comment; street = appt.street;
            city = appt.city; st = appt.st; zIP = appt.zip; email = appt.email; groupGUID = appt.groupGUID;
            privateFlag = appt.privateFlag; reminder = appt.reminder; batch = appt.batch;
            imported = appt.imported; exported = appt.exported; groupFlag = appt.groupFlag;
            deleted = appt.deleted; recordNumber = appt.recordNumber; recurrenceGUID = appt.recurrenceGUID;
            recurrenceType = appt.recurrenceType; weekDays = appt.weekDays; weekOfMonth = appt.weekOfMonth;
            recurrenceEnd = appt.recurrenceEnd; StartDate = appt.start; EndDate = appt.end;
            showedUp = appt.showedUp;
        }

        /// <summary>The appts.sch record of this item.</summary>
        public Appointment GetAppointment()
        {
            return new Appointment
            {
                preparer = preparer, apptType = apptType, firstName = firstName, lastName = lastName,
                companyName = companyName, clientStat = clientStat, ssn = sSN, phoneDay = phoneDay,
                extDay = eXTDay, phoneEve = phoneEve, extEve = eXTEve, phoneCell = phoneCell,
                comment = comment, street = street, city = city, st = st, zip = zIP, email = email,
                groupGUID = groupGUID, privateFlag = privateFlag, reminder = reminder, batch = batch,
                imported = imported, exported = exported, groupFlag = groupFlag, deleted = deleted,
                recordNumber = recordNumber, recurrenceGUID = recurrenceGUID, recurrenceType = recurrenceType,
                weekDays = weekDays, weekOfMonth = weekOfMonth, recurrenceEnd = recurrenceEnd,
                start = StartDate, end = EndDate, showedUp = showedUp
            };
        }

        public Calendar Calendar { get; private set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public Color BackgroundColor { get; set; }

        /// <summary>The item's start (date and time).</summary>
        public DateTime Date { get { return StartDate; } }

        /// <summary>The client's names: first and last name, then the company.</summary>
        public string AllNames
        {
            get
            {
                return string.Join(" ", new[] { firstName, lastName, companyName }
                    .Where(s => !string.IsNullOrWhiteSpace(s)).Select(s => s.Trim()));
            }
        }

        /// <summary>What the calendar shows: the names, or "Private" for a private appointment.</summary>
        public string Text
        {
            // Text here is read-only and built from the record's names or its private flag, unlike
            // the library's CalendarItem, whose Text is set by the caller and drawn as given.
            get
            {
                return privateFlag ? "Private" : AllNames;
            }
        }

        public bool IsOnViewDateRange
        {
            get { return Calendar != null && Calendar.ViewIntersects(this); }
        }

        /// <summary>All the text fields run together, for a search.</summary>
        public string ToSearchString()
        {
            return string.Concat(preparer, " ", firstName, " ", lastName, " ", companyName, " ", sSN, " ",
                phoneDay, " ", phoneEve, " ", phoneCell, " ", street, " ", city, " ", st, " ", zIP, " ",
                email, " ", comment, " ", StartDate.ToString());
        }

        public string preparer;
        public int recordNumber;
        public bool groupFlag;
        public string groupGUID;
        public string recurrenceGUID;
        public string recurrenceType;
        public DateTime recurrenceEnd;
        public int weekDays;
        public int weekOfMonth;
        public bool deleted;
        public bool batch;
        public bool imported;
        public bool exported;
        public bool privateFlag;
        public bool reminder;
        public string firstName;
        public string lastName;
        public string companyName;
        public string sSN;
        public string phoneDay;
        public string eXTDay;
        public string phoneEve;
        public string eXTEve;
        public string phoneCell;
        public string street;
        public string city;
        public string st;
        public string zIP;
        public string email;
        public string comment;
        public string clientStat;
        public string apptType;
        private string showedUp;
    }
}
