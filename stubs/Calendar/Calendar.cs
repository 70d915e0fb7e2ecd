// Stand-in for the third-party "Windows Forms Calendar" control: the calendar itself, as MibeRex
// (002) and DorriRen (010) drive it. It lays its items out by day and time of day in the day,
// week and preparers-side-by-side views (one column a day, or a preparer's column on one day) and
// by day in the month view, and paints them plainly. The mouse selects time units and items,
// creates an item by dragging over empty time (or double-clicking it), moves an item by dragging
// it and resizes it by its top or bottom edge; the Delete key deletes the selected item. Each of
// these raises the event the forms handle.
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// RebuildDays turns the view range, view mode, preparer mode and scrolled columns into
    /// CalendarDay columns and up to six CalendarWeek rows. Each setter of those values calls it,
    /// and it keeps the old CalendarDay objects when the new column list matches them. ItemBounds
    /// lays the items over those columns, and OnPaint and the hit tests (ItemAt, ElementAt) share
    /// that layout. A drag starts in OnMouseDown, which picks Select, Move or a resize and records
    /// the item's dates. OnMouseMove then moves the selection end or the item, and OnMouseUp either
    /// creates an item or raises ItemDatesChanged when the dates differ.
    /// </summary>
    public class Calendar : Control
    {
        /// <summary>The values of calendarView.</summary>
        public enum CalendarViewMode
        {
            Daily = 1,
            Weekly = 2,
            Prepers = 3,
            Monthly = 4
        }

        /// <summary>
        /// Whose items the columns show: one preparer (SinglePreparer), a week of days for one
        /// preparer (FullPreparerList, which the export calls Preparer) or one column for each of
        /// the checked preparers (CheckedList).
        /// </summary>
        public enum CalendarPreparerMode
        {
            SinglePreparer = 0,
            FullPreparerList = 1,
            Preparer = FullPreparerList,
            CheckedList = 2
        }

        private const int HeaderHeight = 22;
        private const int TimeWidth = 64;
        private const int UnitHeight = 16;

        private enum DragMode { None, Select, Move, ResizeStart, ResizeEnd }

        private int view = (int)CalendarViewMode.Daily;
        private CalendarPreparerMode preparerMode = CalendarPreparerMode.SinglePreparer;
        private DateTime viewStart = DateTime.Today;
        private DateTime viewEnd = DateTime.Today.AddDays(1).AddSeconds(-1);
        private string[] fullList;
        private int firstShown, lastShown;
        private int unitsOffset = -32;
        private CalendarTimeScale timeScale = CalendarTimeScale.QuarterHour;
        private CalendarHighlightRange[] highlightRanges = new CalendarHighlightRange[0];
        private CalendarDay[] days = new CalendarDay[0];
        private CalendarWeek[] weeks = new CalendarWeek[0];

        private CalendarItem selectedItem;
        private CalendarItem hoverItem;
        private CalendarSelectableElement selectionEnd;
        private DragMode drag = DragMode.None;
        private CalendarSelectableElement dragOrigin;
        private DateTime dragStart, dragEnd;

        public Calendar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw |
                     ControlStyles.UserPaint | ControlStyles.Selectable, true);
            BackColor = SystemColors.Window;
            Items = new CalendarItemCollection(this);
            prepsInView = 1;
            AllowNew = true;
            RebuildDays();
        }

        public event EventHandler<CalendarItemCancelEventArgs> ItemCreating;
        public event EventHandler<CalendarItemEventArgs> ItemDatesChanged;
        public event EventHandler<CalendarItemEventArgs> ItemDeleted;
        public event EventHandler<CalendarItemEventArgs> ItemDoubleClick;
        public event EventHandler<CalendarItemEventArgs> ItemMouseHover;

        /// <summary>The items on show; the form puts them here.</summary>
        public CalendarItemCollection Items { get; private set; }

        /// <summary>Whether an item made with the mouse joins Items when ItemCreating leaves it.</summary>
        public bool AllowNew { get; set; }

        /// <summary>Set by the form while it handles ItemCreating; a new mouse gesture clears it.</summary>
        public bool stopDetail { get; set; }

        /// <summary>The last mouse position over the calendar.</summary>
        public Point lastLoc { get; set; }

        /// <summary>The view, one of CalendarViewMode's values.</summary>
        public int calendarView
        {
            get { return view; }
            set { view = value; RebuildDays(); }
        }

        public CalendarPreparerMode PreparerMode
        {
            get { return preparerMode; }
            set { preparerMode = value; RebuildDays(); }
        }

        /// <summary>How many columns the form wants side by side.</summary>
        public int prepsInView { get; set; }

        /// <summary>The preparers (lower case) whose items the form places.</summary>
        public string[] prepList { get; set; }

        /// <summary>All the columns that can be scrolled to (preparers, or the week's days).</summary>
        public string[] prepListFull
        {
            get { return fullList; }
            set { fullList = value; RebuildDays(); }
        }

        /// <summary>The first column of prepListFull on show.</summary>
        public int scrollStart
        {
            get { return firstShown; }
            set { firstShown = value; RebuildDays(); }
        }

        /// <summary>The last column of prepListFull on show.</summary>
        public int scrollEnd
        {
            get { return lastShown; }
            set { lastShown = value; RebuildDays(); }
        }

        /// <summary>The first and last day of the week the horizontal scroll moves through.</summary>
        public DateTime HScrollStart { get; set; }
        public DateTime HScrollEnd { get; set; }

        public DateTime ViewStart
        {
            get { return viewStart; }
            set
            {
                viewStart = value.Date;
                if (viewEnd < viewStart) viewEnd = EndOfDay(viewStart);
                RebuildDays();
            }
        }

        public DateTime ViewEnd
        {
            get { return viewEnd; }
            set
            {
                viewEnd = EndOfDay(value);
                if (viewEnd < viewStart) viewStart = value.Date;
                RebuildDays();
            }
        }

        /// <summary>Shows the days from start to end (whole days).</summary>
        public void SetViewRange(DateTime dateStart, DateTime dateEnd)
        {
            viewStart = dateStart.Date;
            viewEnd = EndOfDay(dateEnd < dateStart ? dateStart : dateEnd);
            RebuildDays();
        }

        /// <summary>Sets prepList: the preparers in the columns on show, or the one preparer given.</summary>
        public void SetPrepListView(string preparer)
        {
            if (preparerMode == CalendarPreparerMode.CheckedList && fullList != null)
                prepList = ShownColumns().Select(p => p.ToLower()).ToArray();
            else
                prepList = new[] { preparer == null ? "" : preparer.ToLower() };
            RebuildDays();
        }

        /// <summary>Whether the item falls (partly) within the days on show.</summary>
        public bool ViewIntersects(CalendarItem item)
        {
            return item.StartDate <= viewEnd && item.EndDate >= viewStart;
        }

        /// <summary>Rows scrolled past at the top, as a negative number.</summary>
        public int TimeUnitsOffset
        {
            get { return unitsOffset; }
            set
            {
                int units = 24 * 60 / (int)timeScale;
                unitsOffset = Math.Max(-(units - 1), Math.Min(0, value));
                Invalidate();
            }
        }

        public CalendarTimeScale TimeScale
        {
            get { return timeScale; }
            set { timeScale = value; days = new CalendarDay[0]; RebuildDays(); }
        }

        /// <summary>The working hours shown highlighted.</summary>
        public CalendarHighlightRange[] HighlightRanges
        {
            get { return highlightRanges; }
            set
            {
                highlightRanges = value ?? new CalendarHighlightRange[0];
                foreach (CalendarDay d in days)
                    foreach (CalendarTimeScaleUnit u in d.TimeUnits) u.ApplyRanges(highlightRanges);
                Invalidate();
            }
        }

        public CalendarDay[] Days { get { return days; } }
        public CalendarWeek[] Weeks { get { return weeks; } }

        /// <summary>The time unit (or month day) selected first.</summary>
        public CalendarSelectableElement SelectedElementStart { get; set; }

        /// <summary>The header of the column selected.</summary>
        public string SelectedElementHeader { get; set; }

        private static DateTime EndOfDay(DateTime d)
        {
            return d.Date.AddDays(1).AddSeconds(-1);
        }

        private bool MonthMode { get { return view == (int)CalendarViewMode.Monthly; } }

        private IEnumerable<string> ShownColumns()
        {
            int last = Math.Min(fullList.Length - 1, Math.Max(lastShown, firstShown));
            for (int i = Math.Max(0, firstShown); i <= last; i++) yield return fullList[i];
        }

        // Makes the columns again when what they show has changed (a day's highlights are kept otherwise).
        private void RebuildDays()
        {
            var columns = new List<KeyValuePair<DateTime, string>>();
            var weekList = new List<CalendarWeek>();
            DateTime first = viewStart.AddDays(-(int)viewStart.DayOfWeek);
            for (DateTime w = first; w <= viewEnd && weekList.Count < 6; w = w.AddDays(7)) weekList.Add(new CalendarWeek(w));
            if (MonthMode)
            {
                foreach (CalendarWeek w in weekList)
                    for (int i = 0; i < 7; i++) columns.Add(new KeyValuePair<DateTime, string>(w.StartDate.AddDays(i), null));
            }
            else if (preparerMode == CalendarPreparerMode.CheckedList && fullList != null && fullList.Length > 0)
            {
                foreach (string p in ShownColumns()) columns.Add(new KeyValuePair<DateTime, string>(viewStart, p));
            }
            else
            {
                for (DateTime d = viewStart; d <= viewEnd && columns.Count < 42; d = d.AddDays(1))
                    columns.Add(new KeyValuePair<DateTime, string>(d, null));
            }
            weeks = weekList.ToArray();

            bool same = columns.Count == days.Length;
            for (int i = 0; same && i < columns.Count; i++)
                same = days[i].Date == columns[i].Key.Date && days[i].ForPreparer == (columns[i].Value != null) &&
                       (columns[i].Value == null || days[i].HeaderName == columns[i].Value);
            if (!same)
            {
                days = columns.Select((c, i) => new CalendarDay(this, c.Key, i, c.Value)).ToArray();
                foreach (CalendarDay d in days)
                    foreach (CalendarTimeScaleUnit u in d.TimeUnits) u.ApplyRanges(highlightRanges);
                if (SelectedElementStart != null && !days.Any(d => d.Date == SelectedElementStart.Date.Date))
                    SelectedElementStart = null;
                selectionEnd = null;
            }
            Invalidate();
        }

        private bool IsPreparerColumn(CalendarDay day)
        {
            return day.ForPreparer;
        }

        // ---- geometry ---------------------------------------------------------------------------

        // The client area less the scroll bars the form docks inside the calendar.
        private Rectangle Area
        {
            get
            {
                Rectangle r = ClientRectangle;
                foreach (Control c in Controls)
                {
                    if (!c.Visible) continue;
                    if (c.Dock == DockStyle.Right) r.Width -= c.Width;
                    else if (c.Dock == DockStyle.Bottom) r.Height -= c.Height;
                    else if (c.Dock == DockStyle.Left) { r.X += c.Width; r.Width -= c.Width; }
                    else if (c.Dock == DockStyle.Top) { r.Y += c.Height; r.Height -= c.Height; }
                }
                return r;
            }
        }

        private Rectangle ColumnBounds(int index)
        {
            Rectangle a = Area;
            if (MonthMode)
            {
                int rows = Math.Max(1, weeks.Length);
                int w = a.Width / 7, h = (a.Height - HeaderHeight) / rows;
                return new Rectangle(a.X + (index % 7) * w, a.Y + HeaderHeight + (index / 7) * h, w, h);
            }
            int cw = (a.Width - TimeWidth) / Math.Max(1, days.Length);
            return new Rectangle(a.X + TimeWidth + index * cw, a.Y + HeaderHeight, cw, a.Height - HeaderHeight);
        }

        private int TimeToY(TimeSpan t)
        {
            double units = t.TotalMinutes / (int)timeScale;
            return Area.Y + HeaderHeight + (int)Math.Round((units + unitsOffset) * UnitHeight);
        }

        private bool InColumn(CalendarItem item, CalendarDay day)
        {
            if (item.StartDate.Date != day.Date) return false;
            if (IsPreparerColumn(day))
                return string.Equals((item.preparer ?? "").Trim(), day.HeaderName.Trim(), StringComparison.OrdinalIgnoreCase);
            return true;
        }

        // Each item on show with its rectangle; overlapping items share their column side by side.
        private List<KeyValuePair<CalendarItem, Rectangle>> ItemBounds()
        {
            var result = new List<KeyValuePair<CalendarItem, Rectangle>>();
            for (int i = 0; i < days.Length; i++)
            {
                Rectangle col = ColumnBounds(i);
                List<CalendarItem> mine = Items.Where(it => InColumn(it, days[i])).OrderBy(it => it.StartDate).ThenBy(it => it.EndDate).ToList();
                if (MonthMode)
                {
                    for (int k = 0; k < mine.Count; k++)
                        result.Add(new KeyValuePair<CalendarItem, Rectangle>(mine[k],
                            new Rectangle(col.X + 2, col.Y + 16 + k * 15, col.Width - 4, 14)));
                    continue;
                }
                int n = 0;
                while (n < mine.Count)
                {
                    // one cluster of items overlapping one another
                    var cluster = new List<CalendarItem> { mine[n] };
                    DateTime clusterEnd = mine[n].EndDate;
                    n++;
                    while (n < mine.Count && mine[n].StartDate < clusterEnd)
                    {
                        cluster.Add(mine[n]);
                        if (mine[n].EndDate > clusterEnd) clusterEnd = mine[n].EndDate;
                        n++;
                    }
                    var laneEnds = new List<DateTime>();
                    var lanes = new List<int>();
                    foreach (CalendarItem it in cluster)
                    {
                        int lane = laneEnds.FindIndex(e => e <= it.StartDate);
                        if (lane < 0) { lane = laneEnds.Count; laneEnds.Add(it.EndDate); } else laneEnds[lane] = it.EndDate;
                        lanes.Add(lane);
                    }
                    int width = (col.Width - 8) / laneEnds.Count;
                    for (int k = 0; k < cluster.Count; k++)
                    {
                        CalendarItem it = cluster[k];
                        TimeSpan end = it.EndDate.Date > it.StartDate.Date ? TimeSpan.FromDays(1) : it.EndDate.TimeOfDay;
                        int top = TimeToY(it.StartDate.TimeOfDay);
                        int bottom = Math.Max(TimeToY(end), top + UnitHeight);
                        result.Add(new KeyValuePair<CalendarItem, Rectangle>(it,
                            new Rectangle(col.X + 4 + lanes[k] * width, top, Math.Max(4, width - 2), bottom - top)));
                    }
                }
            }
            return result;
        }

        private CalendarItem ItemAt(Point p)
        {
            // the last painted is on top
            foreach (var kv in Enumerable.Reverse(ItemBounds()))
                if (kv.Value.Contains(p)) return kv.Key;
            return null;
        }

        private CalendarDay DayAt(Point p, bool nearest)
        {
            for (int i = 0; i < days.Length; i++)
            {
                Rectangle c = ColumnBounds(i);
                if (nearest) c = new Rectangle(c.X, int.MinValue / 2, c.Width, int.MaxValue);
                if (c.Contains(p)) return days[i];
            }
            if (nearest && days.Length > 0 && !MonthMode)
                return p.X < ColumnBounds(0).X ? days[0] : days[days.Length - 1];
            return null;
        }

        // The time unit under the point (month view: the day); nearest clamps to the columns.
        private CalendarSelectableElement ElementAt(Point p, bool nearest)
        {
            CalendarDay day = DayAt(p, nearest && !MonthMode);
            if (day == null) return null;
            if (MonthMode) return day;
            if (!nearest && p.Y < Area.Y + HeaderHeight) return null;
            int row = (int)Math.Floor((p.Y - Area.Y - HeaderHeight) / (double)UnitHeight) - unitsOffset;
            row = Math.Max(0, Math.Min(day.TimeUnits.Length - 1, row));
            return day.TimeUnits[row];
        }

        private static CalendarDay DayOf(CalendarSelectableElement e)
        {
            var u = e as CalendarTimeScaleUnit;
            return u != null ? u.Day : (CalendarDay)e;
        }

        private TimeSpan UnitLength { get { return TimeSpan.FromMinutes((int)timeScale); } }

        // ---- painting ---------------------------------------------------------------------------

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            Rectangle a = Area;
            g.Clear(BackColor);
            using (var grid = new Pen(Color.FromArgb(200, 200, 200)))
            using (var headerBrush = new SolidBrush(SystemColors.Control))
            using (var textBrush = new SolidBrush(ForeColor))
            {
                var center = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center, Trimming = StringTrimming.EllipsisCharacter, FormatFlags = StringFormatFlags.NoWrap };
                if (MonthMode)
                {
                    int w = a.Width / 7;
                    for (int i = 0; i < 7; i++)
                    {
                        var hr = new Rectangle(a.X + i * w, a.Y, w, HeaderHeight);
                        g.FillRectangle(headerBrush, hr);
                        g.DrawRectangle(grid, hr);
                        g.DrawString(((DayOfWeek)i).ToString(), Font, textBrush, hr, center);
                    }
                    for (int i = 0; i < days.Length; i++)
                    {
                        Rectangle c = ColumnBounds(i);
                        bool inView = days[i].Date >= viewStart && days[i].Date <= viewEnd;
                        bool selected = IsSelected(days[i]);
                        using (var b = new SolidBrush(selected ? Color.FromArgb(200, 220, 255) : inView ? Color.White : Color.FromArgb(235, 235, 235)))
                            g.FillRectangle(b, c);
                        g.DrawRectangle(grid, c);
                        g.DrawString(days[i].Date.Day.ToString(), Font, inView ? textBrush : Brushes.Gray, c.X + 2, c.Y + 1);
                    }
                }
                else
                {
                    g.SetClip(new Rectangle(a.X, a.Y + HeaderHeight, a.Width, a.Height - HeaderHeight));
                    for (int i = 0; i < days.Length; i++)
                    {
                        Rectangle c = ColumnBounds(i);
                        foreach (CalendarTimeScaleUnit u in days[i].TimeUnits)
                        {
                            int y = TimeToY(u.Date.TimeOfDay);
                            if (y + UnitHeight < a.Y + HeaderHeight || y > a.Bottom) continue;
                            var r = new Rectangle(c.X, y, c.Width, UnitHeight);
                            Color fill = IsSelected(u) ? Color.FromArgb(200, 220, 255) : u.Highlighted ? Color.White : Color.FromArgb(232, 232, 232);
                            using (var b = new SolidBrush(fill)) g.FillRectangle(b, r);
                            g.DrawLine(grid, r.X, r.Y, r.Right, r.Y);
                        }
                        g.DrawLine(grid, c.X, c.Y, c.X, c.Bottom);
                    }
                    // the time column
                    foreach (CalendarTimeScaleUnit u in days.Length > 0 ? days[0].TimeUnits : new CalendarTimeScaleUnit[0])
                    {
                        if (u.Date.Minute != 0) continue;
                        int y = TimeToY(u.Date.TimeOfDay);
                        g.DrawString(u.Date.ToShortTimeString(), Font, textBrush, a.X + 2, y + 1);
                        g.DrawLine(grid, a.X, y, a.X + TimeWidth, y);
                    }
                    g.ResetClip();
                    for (int i = 0; i < days.Length; i++)
                    {
                        Rectangle c = ColumnBounds(i);
                        var hr = new Rectangle(c.X, a.Y, c.Width, HeaderHeight);
                        g.FillRectangle(headerBrush, hr);
                        g.DrawRectangle(grid, hr);
                        g.DrawString(days[i].HeaderName, Font, textBrush, hr, center);
                    }
                    g.FillRectangle(headerBrush, a.X, a.Y, TimeWidth, HeaderHeight);
                    g.SetClip(new Rectangle(a.X, a.Y + HeaderHeight, a.Width, a.Height - HeaderHeight));
                }

                var left = new StringFormat { Trimming = StringTrimming.EllipsisCharacter };
                foreach (var kv in ItemBounds())
                {
                    CalendarItem it = kv.Key;
                    Rectangle r = kv.Value;
                    Color back = it.BackgroundColor.IsEmpty ? Color.FromArgb(192, 211, 234) : it.BackgroundColor;
                    using (var b = new SolidBrush(back)) g.FillRectangle(b, r);
                    using (var p = new Pen(it == selectedItem ? Color.Black : Color.SteelBlue, it == selectedItem ? 2 : 1))
                        g.DrawRectangle(p, r);
                    string text = it.StartDate.ToShortTimeString() + " " + it.Text;
                    g.DrawString(text, Font, textBrush, new RectangleF(r.X + 2, r.Y + 1, r.Width - 3, r.Height - 1), left);
                }
                g.ResetClip();
            }
            base.OnPaint(e);
        }

        private bool IsSelected(CalendarSelectableElement e)
        {
            if (SelectedElementStart == null || selectedItem != null) return false;
            CalendarSelectableElement end = selectionEnd ?? SelectedElementStart;
            if (DayOf(e) != DayOf(SelectedElementStart) && !MonthMode) return false;
            DateTime lo = SelectedElementStart.Date < end.Date ? SelectedElementStart.Date : end.Date;
            DateTime hi = SelectedElementStart.Date < end.Date ? end.Date : SelectedElementStart.Date;
            return e.Date >= lo && e.Date <= hi;
        }

        // ---- mouse and keyboard -----------------------------------------------------------------

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            if (e.Clicks == 1) stopDetail = false;
            if (e.Button == MouseButtons.Left)
            {
                CalendarItem item = ItemAt(e.Location);
                if (item != null)
                {
                    selectedItem = item;
                    Rectangle r = ItemBounds().First(kv => kv.Key == item).Value;
                    drag = MonthMode ? DragMode.Move
                         : e.Y <= r.Top + 3 ? DragMode.ResizeStart
                         : e.Y >= r.Bottom - 4 ? DragMode.ResizeEnd : DragMode.Move;
                    dragOrigin = ElementAt(e.Location, true);
                    dragStart = item.StartDate;
                    dragEnd = item.EndDate;
                }
                else
                {
                    selectedItem = null;
                    CalendarSelectableElement el = ElementAt(e.Location, false);
                    if (el != null && e.Clicks == 1)
                    {
                        SelectedElementStart = el;
                        SelectedElementHeader = DayOf(el).HeaderName;
                        selectionEnd = el;
                        drag = DragMode.Select;
                    }
                }
                Invalidate();
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            lastLoc = e.Location;
            if (drag != DragMode.None && (e.Button & MouseButtons.Left) != 0)
            {
                CalendarSelectableElement el = ElementAt(e.Location, true);
                if (el != null)
                {
                    if (drag == DragMode.Select)
                    {
                        if (MonthMode || DayOf(el) == DayOf(SelectedElementStart)) selectionEnd = el;
                    }
                    else if (selectedItem != null && dragOrigin != null)
                    {
                        DragTo(el);
                    }
                    Invalidate();
                }
            }
            else
            {
                CalendarItem item = ItemAt(e.Location);
                if (item != hoverItem)
                {
                    hoverItem = item;
                    ResetMouseEventArgs();
                }
            }
            base.OnMouseMove(e);
        }

        private void DragTo(CalendarSelectableElement el)
        {
            CalendarItem it = selectedItem;
            TimeSpan delta;
            if (MonthMode || IsPreparerColumn(DayOf(dragOrigin)))
                delta = MonthMode ? el.Date.Date - dragOrigin.Date.Date : el.Date.TimeOfDay - dragOrigin.Date.TimeOfDay;
            else
                delta = el.Date - dragOrigin.Date;
            switch (drag)
            {
                case DragMode.Move:
                    it.StartDate = dragStart + delta;
                    it.EndDate = dragEnd + delta;
                    break;
                case DragMode.ResizeEnd:
                    DateTime end = dragStart.Date + el.Date.TimeOfDay + UnitLength;
                    if (end > it.StartDate) it.EndDate = end;
                    break;
                case DragMode.ResizeStart:
                    DateTime start = dragEnd.Date + el.Date.TimeOfDay;
                    if (start < it.EndDate) it.StartDate = start;
                    break;
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            DragMode was = drag;
            drag = DragMode.None;
            if (was == DragMode.Select && SelectedElementStart != null && selectionEnd != null && selectionEnd != SelectedElementStart)
            {
                CreateItem();
            }
            else if ((was == DragMode.Move || was == DragMode.ResizeStart || was == DragMode.ResizeEnd) && selectedItem != null &&
                     (selectedItem.StartDate != dragStart || selectedItem.EndDate != dragEnd))
            {
                if (ItemDatesChanged != null) ItemDatesChanged(this, new CalendarItemEventArgs(selectedItem));
            }
            Invalidate();
            base.OnMouseUp(e);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            drag = DragMode.None;
            CalendarItem item = ItemAt(e.Location);
            if (item == null && ElementAt(e.Location, false) != null)
                item = CreateItem();
            if (item != null && ItemDoubleClick != null) ItemDoubleClick(this, new CalendarItemEventArgs(item));
            base.OnMouseDoubleClick(e);
        }

        protected override void OnMouseHover(EventArgs e)
        {
            if (hoverItem != null && ItemMouseHover != null) ItemMouseHover(this, new CalendarItemEventArgs(hoverItem));
            base.OnMouseHover(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            if (!MonthMode) TimeUnitsOffset += e.Delta > 0 ? 2 : -2;
            base.OnMouseWheel(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete && selectedItem != null)
            {
                CalendarItem item = selectedItem;
                selectedItem = null;
                Items.Remove(item);
                if (ItemDeleted != null) ItemDeleted(this, new CalendarItemEventArgs(item));
            }
            base.OnKeyDown(e);
        }

        // A new item over the selected time (a whole day in the month view), offered through ItemCreating.
        private CalendarItem CreateItem()
        {
            CalendarSelectableElement a = SelectedElementStart, b = selectionEnd ?? SelectedElementStart;
            if (a == null) return null;
            if (b.Date < a.Date) { CalendarSelectableElement t = a; a = b; b = t; }
            var item = new CalendarItem(this);
            item.StartDate = a.Date;
            item.EndDate = MonthMode ? a.Date : b.Date + UnitLength;
            if (IsPreparerColumn(DayOf(a))) item.preparer = DayOf(a).HeaderName;
            var args = new CalendarItemCancelEventArgs(item);
            if (ItemCreating != null) ItemCreating(this, args);
            if (!args.Cancel && AllowNew)
            {
                Items.Add(item);
                selectedItem = item;
            }
            selectionEnd = null;
            Invalidate();
            return item;
        }
    }

    /// <summary>The calendar's items; a change repaints the calendar.</summary>
    public class CalendarItemCollection : List<CalendarItem>
    {
        private readonly Calendar owner;

        internal CalendarItemCollection(Calendar owner) { this.owner = owner; }

        public new void Add(CalendarItem item) { base.Add(item); owner.Invalidate(); }
        public new void Clear() { base.Clear(); owner.Invalidate(); }
        public new bool Remove(CalendarItem item) { bool r = base.Remove(item); owner.Invalidate(); return r; }
    }
}
