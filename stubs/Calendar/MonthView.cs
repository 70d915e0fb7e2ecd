// Stand-in for the third-party "Windows Forms Calendar" control: its small month picker. It shows
// one month; a click on a day selects that day, its week or its month (SelectionMode), the arrows
// in the title move a month back or on, and each change of the selection raises SelectionChanged.
using System.Drawing;
using System.Globalization;

namespace System.Windows.Forms.Calendar
{
    public class MonthView : Control
    {
        public enum MonthViewSelection
        {
            Days,
            WeeksAndDays,
            Month
        }

        private DateTime selectionStart = DateTime.MinValue;
        private DateTime selectionEnd = DateTime.MinValue;
        private DateTime shownMonth = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);

        public MonthView()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            FirstDayOfWeek = DayOfWeek.Sunday;
            MaxSelectionCount = 42;
        }

        public event EventHandler SelectionChanged;

        public MonthViewSelection SelectionMode { get; set; }
        public DayOfWeek FirstDayOfWeek { get; set; }
        /// <summary>
        /// MaxSelectionCount is stored here, but Select never reads it, so a selection is not
        /// limited by it; the library's month view limits a selection to that many days.
        /// </summary>
        public int MaxSelectionCount { get; set; }

        /// <summary>The date the form last showed in its day or week view.</summary>
        public DateTime LastViewDate { get; set; }

        public Color ArrowsColor { get; set; }
        public Color ArrowsSelectedColor { get; set; }
        public Color DayBackgroundColor { get; set; }
        public Color DayGrayedText { get; set; }
        public Color DaySelectedBackgroundColor { get; set; }
        public Color DaySelectedColor { get; set; }
        public Color DaySelectedTextColor { get; set; }
        public Padding ItemPadding { get; set; }
        public Color MonthTitleColor { get; set; }
        public Color MonthTitleColorInactive { get; set; }
        public Color MonthTitleTextColor { get; set; }
        public Color MonthTitleTextColorInactive { get; set; }
        public Color TodayBorderColor { get; set; }

        /// <summary>The first day selected (midnight).</summary>
        public DateTime SelectionStart
        {
            get { return selectionStart; }
            set
            {
                DateTime start = value.Date;
                DateTime end = selectionEnd < start ? EndOfDay(start) : selectionEnd;
                Select(start, end);
            }
        }

        /// <summary>The last day selected (its last second).</summary>
        public DateTime SelectionEnd
        {
            get { return selectionEnd; }
            set { Select(selectionStart, EndOfDay(value)); }
        }

        /// <summary>Selects the day, week or month of the date, as SelectionMode says.</summary>
        public void SetSelection(DateTime date)
        {
            date = date.Date;
            switch (SelectionMode)
            {
                case MonthViewSelection.WeeksAndDays:
                    DateTime first = date.AddDays(-(((int)date.DayOfWeek - (int)FirstDayOfWeek + 7) % 7));
                    Select(first, EndOfDay(first.AddDays(6)));
                    break;
                case MonthViewSelection.Month:
                    DateTime m = new DateTime(date.Year, date.Month, 1);
                    Select(m, EndOfDay(m.AddMonths(1).AddDays(-1)));
                    break;
                default:
                    Select(date, EndOfDay(date));
                    break;
            }
        }

        private static DateTime EndOfDay(DateTime d)
        {
            return d == DateTime.MinValue ? d : d.Date.AddDays(1).AddSeconds(-1);
        }

        private void Select(DateTime start, DateTime end)
        {
            if (start == selectionStart && end == selectionEnd) return;
            selectionStart = start;
            selectionEnd = end;
            if (start != DateTime.MinValue) shownMonth = new DateTime(start.Year, start.Month, 1);
            Invalidate();
            if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
        }

        // ---- layout: a title row with the arrows, a row of day names, six week rows ----

        private int RowHeight { get { return Math.Max(12, ClientSize.Height / 8); } }
        private int CellWidth { get { return Math.Max(10, ClientSize.Width / 7); } }

        private DateTime FirstShownDay
        {
            get { return shownMonth.AddDays(-(((int)shownMonth.DayOfWeek - (int)FirstDayOfWeek + 7) % 7)); }
        }

        private DateTime? DayAt(Point p)
        {
            int row = p.Y / RowHeight - 2, col = p.X / CellWidth;
            if (row < 0 || row > 5 || col > 6) return null;
            return FirstShownDay.AddDays(row * 7 + col);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                if (e.Y < RowHeight)
                {
                    if (e.X < CellWidth) shownMonth = shownMonth.AddMonths(-1);
                    else if (e.X > ClientSize.Width - CellWidth) shownMonth = shownMonth.AddMonths(1);
                    Invalidate();
                }
                else
                {
                    DateTime? day = DayAt(e.Location);
                    if (day.HasValue) SetSelection(day.Value);
                }
            }
            base.OnMouseDown(e);
        }

        private static Color Or(Color c, Color fallback) { return c.IsEmpty ? fallback : c; }

        /// <summary>
        /// This stub draws a single month with no hover or inactive states, so ArrowsSelectedColor,
        /// DaySelectedColor, ItemPadding and the two inactive title colours are never used. The
        /// library's month view fits as many months as its size allows and draws with those
        /// settings.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(Or(DayBackgroundColor, BackColor));
            int rh = RowHeight, cw = CellWidth;
            var center = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center };
            using (var title = new SolidBrush(Or(MonthTitleColor, SystemColors.ActiveCaption)))
            using (var titleText = new SolidBrush(Or(MonthTitleTextColor, SystemColors.ActiveCaptionText)))
            using (var arrows = new SolidBrush(Or(ArrowsColor, SystemColors.Window)))
            {
                g.FillRectangle(title, 0, 0, ClientSize.Width, rh);
                g.DrawString(shownMonth.ToString("MMMM yyyy", CultureInfo.CurrentCulture), Font, titleText, new RectangleF(0, 0, ClientSize.Width, rh), center);
                g.DrawString("<", Font, arrows, new RectangleF(0, 0, cw, rh), center);
                g.DrawString(">", Font, arrows, new RectangleF(ClientSize.Width - cw, 0, cw, rh), center);
            }
            for (int i = 0; i < 7; i++)
            {
                var name = CultureInfo.CurrentCulture.DateTimeFormat.GetShortestDayName((DayOfWeek)(((int)FirstDayOfWeek + i) % 7));
                using (var gray = new SolidBrush(SystemColors.GrayText)) g.DrawString(name, Font, gray, new RectangleF(i * cw, rh, cw, rh), center);
            }
            DateTime d = FirstShownDay;
            for (int k = 0; k < 42; k++, d = d.AddDays(1))
            {
                var r = new Rectangle((k % 7) * cw, (k / 7 + 2) * rh, cw, rh);
                bool selected = selectionStart != DateTime.MinValue && d >= selectionStart && d <= selectionEnd;
                if (selected)
                    using (var b = new SolidBrush(Or(DaySelectedBackgroundColor, SystemColors.Highlight))) g.FillRectangle(b, r);
                Color text = selected ? Or(DaySelectedTextColor, SystemColors.HighlightText)
                           : d.Month != shownMonth.Month ? Or(DayGrayedText, SystemColors.GrayText) : ForeColor;
                using (var b = new SolidBrush(text)) g.DrawString(d.Day.ToString(), Font, b, r, center);
                if (d == DateTime.Today)
                    using (var p = new Pen(Or(TodayBorderColor, Color.Maroon))) g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1);
            }
            base.OnPaint(e);
        }
    }
}
