// Stands in for MS Project: base calendars of the stand-in (work weeks, shifts, exceptions) and the
// working-time arithmetic that MS Project answers from them (DateDifference, DateAdd, Period).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.MSProject
{
    public class ShiftClass : Shift
    {
        /// <summary>Times of day on MS Project's zero date; an unused shift reads 0.</summary>
        public object Start { get; set; } = 0;
        public object Finish { get; set; } = 0;
        public void Clear() { Start = 0; Finish = 0; }
        internal bool Used => Start is DateTime && Finish is DateTime;
        internal TimeSpan From => ((DateTime)Start).TimeOfDay;
        internal TimeSpan To => ((DateTime)Finish).TimeOfDay == TimeSpan.Zero ? TimeSpan.FromDays(1) : ((DateTime)Finish).TimeOfDay;
        internal static ShiftClass Of(TimeSpan from, TimeSpan to) => new ShiftClass { Start = Zero + from, Finish = Zero + to };
        internal static readonly DateTime Zero = new DateTime(1899, 12, 30);
    }

    /// <summary>Working flag and five shifts: a week day, a work-week day, an exception or a period.</summary>
    public class DayClass : WeekDay, WorkWeekDay, Period
    {
        readonly ShiftClass[] shifts = Enumerable.Range(0, 5).Select(_ => new ShiftClass()).ToArray();
        public bool Working { get; set; }
        public Shift Shift1 { get => shifts[0]; set { } }
        public Shift Shift2 { get => shifts[1]; set { } }
        public Shift Shift3 { get => shifts[2]; set { } }
        public Shift Shift4 { get => shifts[3]; set { } }
        public Shift Shift5 { get => shifts[4]; set { } }
        internal IEnumerable<ShiftClass> Shifts => Working ? shifts.Where(s => s.Used) : Enumerable.Empty<ShiftClass>();
        internal DayClass With(params TimeSpan[] times)
        {
            Working = times.Length > 0;
            for (var i = 0; i < times.Length / 2; i++) { shifts[i].Start = ShiftClass.Zero + times[2 * i]; shifts[i].Finish = ShiftClass.Zero + times[2 * i + 1]; }
            return this;
        }
        internal DayClass CopyTo(DayClass d) => d.With(Shifts.SelectMany(s => new[] { s.From, s.To }).ToArray());
    }

    /// <summary>
    /// An exception here covers every date from Start to Finish, because Covers ignores Type,
    /// Period, Occurrences and the day and month fields. In MS Project those fields make an
    /// exception recur, for example only on the chosen week days of a weekly exception.
    /// </summary>
    public class ExceptionClass : DayClass, Exception
    {
        public Calendar Parent { get; internal set; }
        public string Name { get; set; }
        public object Start { get; set; }
        public object Finish { get; set; }
        public PjExceptionType Type { get; set; } = PjExceptionType.pjDaily;
        public int Occurrences { get; set; } = 1;
        public int Period { get; set; } = 1;
        public int DaysOfWeek { get; set; }
        public PjMonth Month { get; set; }
        public int MonthDay { get; set; }
        public PjExceptionItem MonthItem { get; set; }
        public PjExceptionPosition MonthPosition { get; set; }
        internal bool Covers(DateTime d) => d.Date >= ((DateTime)Start).Date && d.Date <= ((DateTime)Finish).Date;
    }

    /// <summary>
    /// Work-week days are kept here, but Day, WorkMinutes and AddWork read only the calendar's week
    /// days and exceptions. A work week therefore changes no working time in this stub. In MS
    /// Project, a work week's days set the working time between its Start and Finish.
    /// </summary>
    public class WorkWeekClass : WorkWeek
    {
        internal readonly List<DayClass> Days = Enumerable.Range(0, 7).Select(_ => new DayClass()).ToList();
        public string Name { get; set; }
        public object Start { get; set; }
        public object Finish { get; set; }
        public WorkWeekDays WeekDays => new WorkWeekDaysClass(Days);
    }
    public class WeekDaysClass : Items<WeekDay>, WeekDays { public WeekDaysClass(IEnumerable<DayClass> d) : base(d.Cast<WeekDay>()) { } }
    public class WorkWeekDaysClass : Items<WorkWeekDay>, WorkWeekDays { public WorkWeekDaysClass(IEnumerable<DayClass> d) : base(d.Cast<WorkWeekDay>()) { } }
    public class WorkWeeksClass : Items<WorkWeek>, WorkWeeks { public WorkWeeksClass(IEnumerable<WorkWeek> w) : base(w) { } }

    public class CalendarClass : Calendar
    {
        internal ProjectClass P;
        internal int UID;
        /// <summary>Week days 1 (Sunday) to 7.</summary>
        internal readonly List<DayClass> Days = Enumerable.Range(0, 7).Select(_ => new DayClass()).ToList();
        internal readonly List<ExceptionClass> ExceptionList = new List<ExceptionClass>();
        internal readonly List<WorkWeekClass> WorkWeekList = new List<WorkWeekClass>();
        public string Name { get; set; }
        public string Guid { get; } = System.Guid.NewGuid().ToString().ToUpperInvariant();
        public Application Application => ApplicationClass.Current;
        public WeekDays WeekDays => new WeekDaysClass(Days);
        public WorkWeeks WorkWeeks => new WorkWeeksClass(WorkWeekList);
        public Exceptions Exceptions => new ExceptionsClass(ExceptionList);

        /// <summary>The Standard calendar: Monday to Friday, 8:00-12:00 and 13:00-17:00.</summary>
        internal static CalendarClass Standard(ProjectClass p, string name = "Standard")
        {
            var c = new CalendarClass { P = p, Name = name, UID = p.CalendarList.Count + 1 };
            for (var d = 1; d <= 5; d++) c.Days[d].With(TimeSpan.FromHours(8), TimeSpan.FromHours(12), TimeSpan.FromHours(13), TimeSpan.FromHours(17));
            return c;
        }

        /// <summary>The working time of one date: an exception that covers it, else its week day.</summary>
        internal DayClass Day(DateTime d) => (DayClass)ExceptionList.FirstOrDefault(e => e.Covers(d)) ?? Days[(int)d.DayOfWeek];

        /// <summary>
        /// Finish is ignored here, while in MS Project the period spans Start to Finish. The entry
        /// handed back is the calendar's own exception or week day for Start. Setting Working on it
        /// therefore changes every date that entry rules.
        /// </summary>
        public Period Period(object Start, object Finish = null) => Day(Convert.ToDateTime(Start));

        /// <summary>Working minutes from a to b (negative when b is earlier).</summary>
        internal double WorkMinutes(DateTime a, DateTime b)
        {
            if (b < a) return -WorkMinutes(b, a);
            double m = 0;
            for (var d = a.Date; d <= b; d = d.AddDays(1))
                foreach (var s in Day(d).Shifts)
                {
                    var f = d + s.From > a ? d + s.From : a;
                    var t = d + s.To < b ? d + s.To : b;
                    if (t > f) m += (t - f).TotalMinutes;
                }
            return m;
        }

        /// <summary>The date that lies the given working minutes after (or before) a date.</summary>
        internal DateTime AddWork(DateTime a, double minutes)
        {
            if (minutes == 0) return a;
            var back = minutes < 0;
            minutes = Math.Abs(minutes);
            for (var d = a.Date; Math.Abs((d - a.Date).TotalDays) < 36600; d = d.AddDays(back ? -1 : 1))
            {
                var shifts = Day(d).Shifts.Select(s => (f: d + s.From, t: d + s.To));
                foreach (var (f0, t0) in back ? shifts.Reverse() : shifts)
                {
                    var f = back ? f0 : (f0 > a ? f0 : a);
                    var t = back ? (t0 < a ? t0 : a) : t0;
                    if (t <= f) continue;
                    var len = (t - f).TotalMinutes;
                    if (minutes <= len) return back ? t.AddMinutes(-minutes) : f.AddMinutes(minutes);
                    minutes -= len;
                }
            }
            return a;
        }
    }
}
