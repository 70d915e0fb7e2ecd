// Stand-in for the third-party "Windows Forms Calendar" control: the calendar's elements as its
// callers read them (days, their time units, weeks, highlight ranges, the time scale, colours).
using System.Drawing;
using System.Globalization;

namespace System.Windows.Forms.Calendar
{
    /// <summary>Length of one time unit (one row of a day column) in minutes.</summary>
    public enum CalendarTimeScale
    {
        QuarterHour = 15
    }

    /// <summary>A part of the calendar that can be selected: a day, or a time unit of a day.</summary>
    public abstract class CalendarSelectableElement
    {
        public DateTime Date { get; protected set; }
    }

    /// <summary>One column: a date, and in the preparers view the preparer it shows.</summary>
    public class CalendarDay : CalendarSelectableElement
    {
        internal CalendarDay(Calendar calendar, DateTime date, int index, string header)
        {
            Date = date.Date;
            Index = index;
            ForPreparer = header != null;
            HeaderName = header ?? date.ToString("ddd M/d", CultureInfo.CurrentCulture);
            int minutes = (int)calendar.TimeScale;
            TimeUnits = new CalendarTimeScaleUnit[24 * 60 / minutes];
            for (int i = 0; i < TimeUnits.Length; i++)
                TimeUnits[i] = new CalendarTimeScaleUnit(this, i, Date.AddMinutes(i * minutes), minutes);
        }

        public string HeaderName { get; private set; }
        internal bool ForPreparer { get; private set; }
        public int Index { get; private set; }
        public CalendarTimeScaleUnit[] TimeUnits { get; private set; }
    }

    /// <summary>One row of a day column. Highlighted marks the working hours.</summary>
    public class CalendarTimeScaleUnit : CalendarSelectableElement
    {
        internal CalendarTimeScaleUnit(CalendarDay day, int index, DateTime date, int minutes)
        {
            Day = day;
            Index = index;
            Date = date;
            Duration = TimeSpan.FromMinutes(minutes);
        }

        internal CalendarDay Day { get; private set; }
        internal int Index { get; private set; }
        internal TimeSpan Duration { get; private set; }

        public bool Highlighted { get; private set; }

        /// <summary>Marks the unit as within (or outside) a preparer's working hours.</summary>
        public void SetHighlightedPrep(bool highlighted)
        {
            Highlighted = highlighted;
        }

        internal void ApplyRanges(CalendarHighlightRange[] ranges)
        {
            Highlighted = false;
            if (ranges == null) return;
            foreach (CalendarHighlightRange r in ranges)
                if (r != null && r.DayOfWeek == Date.DayOfWeek && Date.TimeOfDay >= r.StartTime && Date.TimeOfDay < r.EndTime)
                    Highlighted = true;
        }

        public override string ToString()
        {
            return Date.ToString("dddd", CultureInfo.CurrentCulture) + " - " + Date.ToShortTimeString();
        }
    }

    /// <summary>A week row of the month view.</summary>
    public class CalendarWeek
    {
        internal CalendarWeek(DateTime start) { StartDate = start.Date; }

        public DateTime StartDate { get; private set; }
        public DateTime EndDate { get { return StartDate.AddDays(6); } }
    }

    /// <summary>The hours of a week day shown as working time.</summary>
    public class CalendarHighlightRange
    {
        public DayOfWeek DayOfWeek { get; set; }
        public TimeSpan StartTime { get; set; }
        public TimeSpan EndTime { get; set; }
    }

    public static class CalendarColorTable
    {
        /// <summary>A colour from "#RRGGBB" (or "RRGGBB").</summary>
        public static Color FromHex(string hex)
        {
            hex = hex.TrimStart('#');
            return Color.FromArgb(int.Parse(hex.Substring(0, 2), NumberStyles.HexNumber),
                                  int.Parse(hex.Substring(2, 2), NumberStyles.HexNumber),
                                  int.Parse(hex.Substring(4, 2), NumberStyles.HexNumber));
        }
    }

    public class CalendarItemEventArgs : EventArgs
    {
        public CalendarItemEventArgs(CalendarItem item) { Item = item; }
        public CalendarItem Item { get; private set; }
    }

    public class CalendarItemCancelEventArgs : System.ComponentModel.CancelEventArgs
    {
        public CalendarItemCancelEventArgs(CalendarItem item) { Item = item; }
        public CalendarItem Item { get; private set; }
    }
}
