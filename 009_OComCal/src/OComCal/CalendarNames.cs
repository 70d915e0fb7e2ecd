namespace OComCal
{
    // The calendar control (stubs/Calendar, namespace System.Windows.Forms.Calendar) under the
    // OComCal names that DorriRen's designer and code and PushPull use.

    public class Calendar : System.Windows.Forms.Calendar.Calendar
    {
    }

    public class CalendarHighlightRange : System.Windows.Forms.Calendar.CalendarHighlightRange
    {
    }

    public class CalendarItem : System.Windows.Forms.Calendar.CalendarItem
    {
        public CalendarItem(System.Windows.Forms.Calendar.Calendar calendar) : base(calendar)
        {
        }

        public CalendarItem(System.Windows.Forms.Calendar.Calendar calendar, Appointment appt) : base(calendar, appt)
        {
        }
    }
}
