/*
 * Carries a calendar and a date range to the handlers of a calendar-load event. Only the start
 * date can be changed after construction.
 */
using System;

namespace OComCal
{
    public class CalendarLoadEventArgs : EventArgs
    {
        private Calendar _calendar;
        private DateTime _dateStart;
        private DateTime _dateEnd;

        public CalendarLoadEventArgs(Calendar calendar, DateTime dateStart, DateTime dateEnd)
        {
            _calendar = calendar;
            _dateEnd = dateEnd;
            _dateStart = dateStart;
        }

        public Calendar Calendar
        {
            get { return _calendar; }
        }

        public DateTime DateStart
        {
            get { return _dateStart; }
            // This is the only setter, so handlers can move the range start, while the calendar
            // and the end date stay as the constructor set them.
            set { _dateStart = value; }
        }

        public DateTime DateEnd
        {
            get { return _dateEnd; }
        }
    }
}
