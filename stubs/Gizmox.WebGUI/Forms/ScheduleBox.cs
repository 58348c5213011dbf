// Stand-in for Gizmox.WebGUI.Forms.ScheduleBox, a calendar that shows events in a week. It is a
// plain panel that draws the week from FirstDate's week start on: a row with the days (below the
// month, when DisplayMonthHeader), one column per day, one row of 34 px per hour (work hours
// white), and each event as a coloured box with its subject. A click,
// a double click or a right click (the event's context menu) on an event raises the box's events.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public enum ScheduleBoxView
    {
        Week
    }

    public enum ScheduleBoxHourFormat
    {
        /// <summary>24-hour times, e.g. 08:00.</summary>
        Full
    }

    public class ScheduleBox : Panel
    {
        public delegate void ScheduleBoxEventHandler(object sender, ScheduleBoxEventArgs e);

        public class ScheduleBoxEventArgs : EventArgs
        {
            public ScheduleBoxEventArgs(ScheduleBoxEvent scheduleEvent)
            {
                Event = scheduleEvent;
            }

            public ScheduleBoxEvent Event { get; }
        }

        private const int HourColumnWidth = 54;
        private const int HourHeight = 34;
        private const int HeaderHeight = 20;

        private DateTime firstDate = DateTime.Today;
        private Day firstDayOfWeek = Day.Monday;
        private bool displayMonthHeader = true;
        private int workStartHour = 8;
        private int workEndHour = 18;
        private ScheduleBoxEvent menuEvent;

        public ScheduleBox()
        {
            Events = new ScheduleBoxEventCollection(this);
            DoubleBuffered = true;
            BackColor = Color.White;
        }

        public event ScheduleBoxEventHandler EventClick;
        public event ScheduleBoxEventHandler EventDoubleClick;
        /// <summary>A context-menu item was chosen on an event (the event is the args' Member).</summary>
        public event MenuEventHandler MenuClick;

        public new ScheduleBoxEventCollection Events { get; }

        public ScheduleBoxView View { get; set; }

        public ScheduleBoxHourFormat HourFormat { get; set; }

        public DateTime FirstDate
        {
            get => firstDate;
            set { firstDate = value; Invalidate(); }
        }

        public Day FirstDayOfWeek
        {
            get => firstDayOfWeek;
            set { firstDayOfWeek = value; Invalidate(); }
        }

        public bool DisplayMonthHeader
        {
            get => displayMonthHeader;
            set { displayMonthHeader = value; Invalidate(); }
        }

        public int WorkStartHour
        {
            get => workStartHour;
            set { workStartHour = value; Invalidate(); }
        }

        public int WorkEndHour
        {
            get => workEndHour;
            set { workEndHour = value; Invalidate(); }
        }

        /// <summary>The first day shown: the week start (FirstDayOfWeek) on or before FirstDate.</summary>
        private DateTime WeekStart
        {
            get
            {
                // Day counts from Monday = 0 and DayOfWeek from Sunday = 0, so adding one and
                // wrapping at 7 converts it: Monday gives DayOfWeek 1. For a Thursday FirstDate
                // (4) the box steps back (4 - 1 + 7) % 7 = 3 days to Monday.
                var start = (DayOfWeek)(((int)firstDayOfWeek + 1) % 7);
                return firstDate.Date.AddDays(-(((int)firstDate.DayOfWeek - (int)start + 7) % 7));
            }
        }

        public void PerformEventClick(ScheduleBoxEvent scheduleEvent)
        {
            EventClick?.Invoke(this, new ScheduleBoxEventArgs(scheduleEvent));
        }

        public void PerformEventDoubleClick(ScheduleBoxEvent scheduleEvent)
        {
            EventDoubleClick?.Invoke(this, new ScheduleBoxEventArgs(scheduleEvent));
        }

        public void PerformMenuClick(MenuItem item, ScheduleBoxEvent scheduleEvent)
        {
            MenuClick?.Invoke(this, new MenuItemEventArgs(item, scheduleEvent));
        }

        private int Top0 => displayMonthHeader ? 2 * HeaderHeight : HeaderHeight;

        private float DayWidth => Math.Max(1f, (Width - HourColumnWidth) / 7f);

        /// <summary>The box an event takes; events that overlap on a day share its width.</summary>
        private IEnumerable<KeyValuePair<ScheduleBoxEvent, RectangleF>> EventBoxes()
        {
            var weekStart = WeekStart;
            for (var day = 0; day < 7; day++)
            {
                var date = weekStart.AddDays(day);
                var dayEvents = Events.Where(e => e.Start.Date == date).OrderBy(e => e.Start).ToList();
                var laneEnds = new List<DateTime>();
                var lanes = new Dictionary<ScheduleBoxEvent, int>();
                foreach (var e in dayEvents)
                {
                    // Each event takes the first lane whose last event ended by its start, or else
                    // a new lane, and every event that day then gets the day's width divided by
                    // the lane count: events 9-10, 9:30-11 and 10-11 use two lanes, the third
                    // reusing lane 0.
                    var lane = laneEnds.FindIndex(end => end <= e.Start);
                    if (lane < 0) { lane = laneEnds.Count; laneEnds.Add(e.End); }
                    else laneEnds[lane] = e.End;
                    lanes[e] = lane;
                }
                foreach (var e in dayEvents)
                {
                    var laneWidth = DayWidth / laneEnds.Count;
                    var top = Top0 + (float)e.Start.TimeOfDay.TotalHours * HourHeight;
                    // An event that ends on a later date runs to the bottom of its start day and
                    // is not drawn on the following days, since each day only takes events
                    // starting on it.
                    var bottom = Top0 + (float)(e.End.Date > date ? 24 : e.End.TimeOfDay.TotalHours) * HourHeight;
                    // Boxes are inset one pixel on each side and are at least 8 px tall, so an
                    // event with no length still shows.
                    yield return new KeyValuePair<ScheduleBoxEvent, RectangleF>(e,
                        new RectangleF(HourColumnWidth + day * DayWidth + lanes[e] * laneWidth + 1, top + 1, laneWidth - 2, Math.Max(bottom - top - 2, 8)));
                }
            }
        }

        /// <summary>
        /// Where boxes overlap, the last one yielded wins, the same one that is painted last and so
        /// lies on top.
        /// </summary>
        private ScheduleBoxEvent EventAt(Point p) =>
            EventBoxes().Where(kv => kv.Value.Contains(p)).Select(kv => kv.Key).LastOrDefault();

        protected override void OnPaint(SWF.PaintEventArgs pe)
        {
            base.OnPaint(pe);
            var g = pe.Graphics;
            var weekStart = WeekStart;
            var bounds = new RectangleF(HourColumnWidth, Top0, 7 * DayWidth, 24 * HourHeight);
            g.FillRectangle(Brushes.Gainsboro, bounds);
            g.FillRectangle(Brushes.White, HourColumnWidth, Top0 + workStartHour * HourHeight, 7 * DayWidth, (workEndHour - workStartHour) * HourHeight);
            if (displayMonthHeader)
                g.DrawString(weekStart.ToString("MMMM yyyy"), Font, Brushes.Black, HourColumnWidth + 4, 3);
            for (var h = 0; h < 24; h++)
            {
                var y = Top0 + h * HourHeight;
                g.DrawLine(Pens.Silver, 0, y, bounds.Right, y);
                g.DrawString(new DateTime(2000, 1, 1, h, 0, 0).ToString("HH:mm"), Font, Brushes.DimGray, 4, y + 2);
            }
            for (var d = 0; d <= 7; d++)
            {
                g.DrawLine(Pens.Silver, HourColumnWidth + d * DayWidth, Top0 - HeaderHeight, HourColumnWidth + d * DayWidth, bounds.Bottom);
                if (d < 7) g.DrawString(weekStart.AddDays(d).ToString("ddd dd"), Font, Brushes.Black, HourColumnWidth + d * DayWidth + 4, Top0 - HeaderHeight + 3);
            }
            foreach (var kv in EventBoxes())
            {
                var color = kv.Key.BackgroundColor.IsEmpty ? Color.LightSteelBlue : kv.Key.BackgroundColor;
                using (var brush = new SolidBrush(color))
                    g.FillRectangle(brush, kv.Value);
                g.DrawRectangle(Pens.SteelBlue, kv.Value.X, kv.Value.Y, kv.Value.Width, kv.Value.Height);
                g.DrawString(kv.Key.Start.ToString("HH:mm") + " " + kv.Key.Subject, Font, Brushes.Black, kv.Value);
            }
        }

        protected override void OnMouseClick(SWF.MouseEventArgs e)
        {
            base.OnMouseClick(e);
            var scheduleEvent = EventAt(e.Location);
            if (scheduleEvent == null) return;
            if (e.Button == SWF.MouseButtons.Left) PerformEventClick(scheduleEvent);
            else if (e.Button == SWF.MouseButtons.Right && scheduleEvent.ContextMenu != null) ShowMenu(scheduleEvent, e.Location);
        }

        protected override void OnMouseDoubleClick(SWF.MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            var scheduleEvent = EventAt(e.Location);
            if (scheduleEvent != null && e.Button == SWF.MouseButtons.Left) PerformEventDoubleClick(scheduleEvent);
        }

        private void ShowMenu(ScheduleBoxEvent scheduleEvent, Point location)
        {
            menuEvent = scheduleEvent;
            foreach (var item in scheduleEvent.ContextMenu.MenuItems.OfType<MenuItem>())
            {
                item.Click -= MenuItem_Click;
                item.Click += MenuItem_Click;
            }
            scheduleEvent.ContextMenu.Show(this, location);
        }

        private void MenuItem_Click(object sender, EventArgs e)
        {
            // One menu can serve several boxes; only the box that opened it answers.
            if (menuEvent == null || ((MenuItem)sender).GetContextMenu()?.SourceControl != this) return;
            PerformMenuClick((MenuItem)sender, menuEvent);
        }
    }

    public class ScheduleBoxEvent
    {
        private DateTime start;
        private DateTime end;
        private Color backgroundColor;

        public ScheduleBoxEvent(string subject, DateTime start, DateTime end)
        {
            Subject = subject;
            this.start = start;
            this.end = end;
        }

        internal ScheduleBox Owner { get; set; }

        public string ID { get; } = Guid.NewGuid().ToString();

        public string Subject { get; set; }

        public object Tag { get; set; }

        public ContextMenu ContextMenu { get; set; }

        public DateTime Start
        {
            get => start;
            set { start = value; Owner?.Invalidate(); }
        }

        public DateTime End
        {
            get => end;
            set { end = value; Owner?.Invalidate(); }
        }

        public Color BackgroundColor
        {
            get => backgroundColor;
            set { backgroundColor = value; Owner?.Invalidate(); }
        }
    }

    public class ScheduleBoxEventCollection : Collection<ScheduleBoxEvent>
    {
        private readonly ScheduleBox owner;

        internal ScheduleBoxEventCollection(ScheduleBox owner)
        {
            this.owner = owner;
        }

        public ScheduleBoxEvent Add(string subject, DateTime start, DateTime end)
        {
            var scheduleEvent = new ScheduleBoxEvent(subject, start, end);
            Add(scheduleEvent);
            return scheduleEvent;
        }

        protected override void InsertItem(int index, ScheduleBoxEvent item)
        {
            base.InsertItem(index, item);
            item.Owner = owner;
            owner.Invalidate();
        }

        protected override void ClearItems()
        {
            foreach (var item in this) item.Owner = null;
            base.ClearItems();
            owner.Invalidate();
        }
    }
}
