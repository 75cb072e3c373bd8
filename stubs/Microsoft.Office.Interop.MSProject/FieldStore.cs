// Stands in for MS Project: the field store of the stand-in's tasks, resources and assignments, the
// text form of their fields (GetField / SetField) and the COM-style 1-based collections.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.MSProject
{
    public abstract class FieldItem
    {
        internal Dictionary<string, object> Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        internal ProjectClass P;
        public Application Application => ApplicationClass.Current;

        protected T G<T>([CallerMemberName] string n = null) => (T)Field.To(Values.TryGetValue(n, out var v) ? v : null, typeof(T), n);
        protected object O([CallerMemberName] string n = null) => G<object>(n);
        protected string T([CallerMemberName] string n = null) => G<string>(n);
        protected bool B([CallerMemberName] string n = null) => G<bool>(n);
        protected double D([CallerMemberName] string n = null) => G<double>(n);
        protected void S(object v, [CallerMemberName] string n = null) => Values[n] = Field.Store(v, n);

        /// <summary>Field text by field constant: the member named after it (pjTaskText1 -> Text1, pjTaskSheetNotes -> Notes), else text kept by field id.</summary>
        internal string GetText(Enum field, string prefix)
        {
            var n = field.ToString().Substring(prefix.Length).Replace("SheetNotes", "Notes");
            var p = Field.Prop(GetType(), n);
            if (p == null) return Values.TryGetValue(n, out var v) || Values.TryGetValue("#" + Convert.ToInt32(field), out v) ? Field.Format(v, n, P?.MinutesPerDay ?? 480) : "";
            return Field.Format(p.GetValue(this), p.Name, P?.MinutesPerDay ?? 480);
        }

        internal void SetText(Enum field, string prefix, string value)
        {
            var p = Field.Prop(GetType(), field.ToString().Substring(prefix.Length).Replace("SheetNotes", "Notes"));
            if (p == null || !p.CanWrite) Values["#" + Convert.ToInt32(field)] = value;
            else p.SetValue(this, Field.Parse(value, p.PropertyType, p.Name, P?.MinutesPerDay ?? 480));
        }
    }

    /// <summary>Kinds of field values by name, their stored form, and their text as MS Project shows it.</summary>
    public static class Field
    {
        static readonly Dictionary<string, PropertyInfo> props = new Dictionary<string, PropertyInfo>();
        static readonly Regex date = new Regex(@"(Start|Finish|Date|Deadline|Resume|Stop|Created|EarlierThan)\d*$"),
            duration = new Regex(@"(Duration\d*|Slack|StartVariance|FinishVariance|DurationVariance|Delay|Lag)$"),
            work = new Regex(@"Work\d*$|WorkVariance$"), percent = new Regex(@"Percent\w*Complete$"),
            number = new Regex(@"(CPI|SPI|TCPI|CVPercent|SVPercent|Cost\d*|CostVariance|Rate|CostPerUse|ACWP|BCWP|BCWS|EAC|VAC|CV|SV|Units|Number\d+|Priority)$"),
            flag = new Regex(@"^(FixedDuration|LinkedFields|SubProjectReadOnly|Warning|IgnoreWarnings|Is\w+Valid|Critical|Milestone|Summary|Active|Manual|Estimated|Marked|Rollup|HideBar|ExternalTask|Recurring|EffortDriven|IsSubproject\w*|Overallocated|Path\w+|GroupBySummary|IgnoreResourceCalendar|Level\w+|Placeholder|IsPublished|ResumeValid|Confirmed|\w*Pending|UpdateNeeded|\w*Flag\d+|\w+Estimated)$");

        internal static PropertyInfo Prop(Type t, string name)
        {
            lock (props)
            {
                if (!props.TryGetValue(t.Name + "." + name, out var p)) props[t.Name + "." + name] = p = t.GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                return p;
            }
        }

        internal static bool IsDate(string n) => date.IsMatch(n) && !n.EndsWith("Text");
        internal static bool IsDuration(string n) => duration.IsMatch(n) && !n.EndsWith("Text") && n != "FixedDuration";

        /// <summary>What a member answers when nothing was stored: NA for dates, 0 for amounts, false for flags, "" else.</summary>
        static object Unset(string n) => IsDate(n) ? "NA" : IsDuration(n) || percent.IsMatch(n) || n == "Objects" || n == "RecalcFlags" ? 0 : work.IsMatch(n) || number.IsMatch(n) ? (object)0d : flag.IsMatch(n) ? false : (object)"";

        internal static object To(object v, Type t, string n)
        {
            if (t == typeof(object)) return v ?? Unset(n);
            if (v == null || v is string s0 && s0.Length == 0 && t != typeof(string)) return t == typeof(string) ? "" : t.IsValueType ? Activator.CreateInstance(t) : null;
            if (t.IsInstanceOfType(v)) return v;
            if (t == typeof(string)) return Format(v, n, 480);
            if (t == typeof(bool)) return v is string s ? s == "1" || s.Equals("Yes", StringComparison.OrdinalIgnoreCase) || s.Equals("True", StringComparison.OrdinalIgnoreCase) : Convert.ToBoolean(v);
            if (t.IsEnum) return Enum.ToObject(t, v is string e && !int.TryParse(e, out _) ? Enum.Parse(t, e, true) : Convert.ToInt32(v));
            if (t == typeof(DateTime)) return v is string d ? DateTime.Parse(d, CultureInfo.CurrentCulture) : Convert.ToDateTime(v);
            return Convert.ChangeType(v is string x ? Number(x) : v, t, CultureInfo.InvariantCulture);
        }

        /// <summary>Values given to a field are kept as MS Project keeps them: dates as DateTime, durations in minutes.</summary>
        internal static object Store(object v, string n)
        {
            if (!(v is string s)) return v is DateTime || v == null || !IsDuration(n) ? v : (object)Convert.ToInt32(v);
            if (IsDate(n)) return s == "" || s == "NA" ? null : (object)DateTime.Parse(s, CultureInfo.CurrentCulture);
            // Store always reads a day as 480 minutes, whatever the project's minutes per day. MS
            // Project converts day units with the project's own setting. GetText and SetText do
            // pass the project's value.
            if (IsDuration(n)) return ParseDuration(s, 480);
            if (work.IsMatch(n)) return ParseDuration(s, 480, 60);
            if (percent.IsMatch(n)) return s == "" ? 0 : (int)Math.Round(Number(s));
            if (number.IsMatch(n)) return s == "" ? 0d : Number(s);
            if (flag.IsMatch(n)) return To(s, typeof(bool), n);
            return s;
        }

        internal static object Parse(string s, Type t, string n, double minutesPerDay)
        {
            if (t != typeof(object) && t != typeof(string)) return To(t == typeof(bool) || t.IsEnum ? (object)s : IsDuration(n) ? ParseDuration(s, minutesPerDay) : s, t, n);
            return t == typeof(string) ? s : IsDuration(n) ? ParseDuration(s, minutesPerDay) : Store(s, n);
        }

        static double Number(string s) => double.Parse(Regex.Replace(s, @"[^\d.,\-eE]", "").Replace(",", ""), CultureInfo.InvariantCulture);

        /// <summary>Minutes of a duration text such as "5d", "2 days", "3h", "1 wk", "30m" (unit default: days).</summary>
        public static int ParseDuration(string s, double minutesPerDay, double defaultUnit = 0)
        {
            var m = Regex.Match(s ?? "", @"^\s*([-+]?[\d.]+)\s*(e?)([a-z]*)", RegexOptions.IgnoreCase);
            // Text that does not start with a number gives 0 minutes here, where MS Project
            // rejects an invalid duration.
            if (!m.Success) return 0;
            var n = double.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture);
            var u = m.Groups[3].Value.ToLowerInvariant();
            var per = u.StartsWith("mo") ? minutesPerDay * 20 : u.StartsWith("m") ? 1 : u.StartsWith("h") ? 60 : u.StartsWith("w") ? minutesPerDay * 5 : u.StartsWith("d") ? minutesPerDay : defaultUnit > 0 ? defaultUnit : minutesPerDay;
            // Elapsed weeks and elapsed months count as one elapsed day (1440 minutes) here. In MS
            // Project an elapsed week is seven 24-hour days. For example, "2ew" gives 2880 minutes
            // here instead of 20160.
            if (m.Groups[2].Value.Length > 0) per = u.StartsWith("m") && !u.StartsWith("mo") ? 1 : u.StartsWith("h") ? 60 : 1440;
            return (int)Math.Round(n * per);
        }

        public static string FormatDuration(double minutes, double minutesPerDay)
        {
            var d = minutes / minutesPerDay;
            return d.ToString("0.##", CultureInfo.CurrentCulture) + (d == 1 ? " day" : " days");
        }

        internal static string Format(object v, string n, double minutesPerDay)
        {
            if (v == null) return IsDate(n) ? "NA" : "";
            switch (v)
            {
                case string s: return s;
                case bool b: return b ? "Yes" : "No";
                case DateTime d: return d.ToString("g", CultureInfo.CurrentCulture);
                case Enum e: return e.ToString();
            }
            var x = Convert.ToDouble(v, CultureInfo.InvariantCulture);
            if (IsDuration(n)) return FormatDuration(x, minutesPerDay);
            if (work.IsMatch(n)) return (x / 60).ToString("0.##", CultureInfo.CurrentCulture) + " hrs";
            if (percent.IsMatch(n)) return x.ToString("0", CultureInfo.CurrentCulture) + "%";
            if (flag.IsMatch(n)) return x != 0 ? "Yes" : "No";
            return x.ToString(CultureInfo.CurrentCulture);
        }
    }

    /// <summary>A COM-style collection: Count, 1-based Item by position or by name, enumeration.</summary>
    public class Items<T> : IEnumerable where T : class
    {
        internal readonly List<T> List;
        public Items(IEnumerable<T> items) { List = items as List<T> ?? items.ToList(); }
        public int Count => List.Count;
        /// <summary>
        /// A name that matches no item throws ArgumentException here, where MS Project raises a COM
        /// error as it does for a bad position.
        /// </summary>
        public T this[object Index] => Index is string name ? List.FirstOrDefault(i => string.Equals(Prop(i, "Name"), name, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("No item named " + name) : Convert.ToInt32(Index) is int i && i > 0 && i <= List.Count ? List[i - 1] : throw new System.Runtime.InteropServices.COMException("The argument value is not valid.");
        public IEnumerator GetEnumerator() => List.GetEnumerator();
        static string Prop(T i, string n) => i.GetType().GetProperty(n)?.GetValue(i) as string;
    }

    public class NamedItem { public string Name { get; set; } }
    public class AssignmentsClass : Items<Assignment>, Assignments
    {
        readonly TaskClass task;
        public AssignmentsClass(IEnumerable<Assignment> a, TaskClass t = null) : base(a) { task = t; }
        /// <summary>The assignment of that Unique ID, given with or without the offset that MS Project adds to assignment Unique IDs.</summary>
        public new Assignment this[object Index] => List.FirstOrDefault(a => a.UniqueID == Convert.ToInt32(Index) || a.UniqueID == Convert.ToInt32(Index) + AssignmentClass.Offset)
            ?? throw new System.Runtime.InteropServices.COMException("The argument value is not valid.");
        public Assignment Add(object TaskID, object ResourceID, object Units) => (task?.P ?? ApplicationClass.Active).AddAssignment(task ?? ApplicationClass.Active.TaskByID(TaskID), ResourceID, Units);
    }
    public class CalendarsClass : Items<Calendar>, Calendars { public CalendarsClass(IEnumerable<Calendar> i) : base(i) { } }
    public class ExceptionsClass : Items<Exception>, Exceptions { public ExceptionsClass(IEnumerable<Exception> i) : base(i) { } }
    public class GroupCriteriaClass : Items<GroupCriterion2>, GroupCriteria2
    {
        public GroupCriteriaClass() : base(new List<GroupCriterion2>()) { }
        /// <summary>
        /// Ascending and FontName are dropped and FontSize is kept only when passed as an int. MS
        /// Project's AddEx stores the sort order and font on the criterion, with a default size of
        /// 8.
        /// </summary>
        public GroupCriterion2 AddEx(string FieldName, object Ascending, object FontName, object FontSize)
        {
            var c = new GroupCriterionClass { FieldName = FieldName, FontSize = FontSize is int s ? s : 8 };
            List.Add(c);
            return c;
        }
    }
    public class GroupCriterionClass : GroupCriterion2
    {
        public int CellColorEx { get; set; }
        public string FieldName { get; set; }
        public PjColor FontColor { get; set; }
        public int FontSize { get; set; }
        public object GroupInterval { get; set; }
        public PjGroupOn GroupOn { get; set; }
    }
    public class Group2Class : NamedItem, Group2
    {
        internal ProjectClass P;
        public GroupCriteria2 GroupCriteria { get; set; } = new GroupCriteriaClass();
        public bool MaintainHierarchy { get; set; }
        public void Delete() => P.Groups.List.Remove(this);
    }
    public class TaskGroupsClass : Items<Group2>, TaskGroups2
    {
        readonly ProjectClass p;
        public TaskGroupsClass(ProjectClass p) : base(new List<Group2>()) { this.p = p; }
        public Group2 Add(string Name, string FieldName)
        {
            var g = new Group2Class { Name = Name, P = p };
            g.GroupCriteria.AddEx(FieldName, true, null, null);
            List.Add(g);
            return g;
        }
    }
    public class ListClass : Items<object>, List { public ListClass(IEnumerable<object> i) : base(i) { } }
    public class OutlineCodeClass : OutlineCode { public string DefaultValue { get; set; } public PjField FieldID { get; set; } }
    public class OutlineCodesClass : Items<OutlineCode>, OutlineCodes { public OutlineCodesClass() : base(new List<OutlineCode>()) { } }
    public class ProfileClass : NamedItem, Profile
    {
        public PjConnectionState ConnectionState { get; set; }
        public PjProfileType Type { get; set; }
        public string Server { get; set; }
    }
    public class ProfilesClass : Items<Profile>, Profiles
    {
        public ProfilesClass(Profile p) : base(new List<Profile> { p }) { ActiveProfile = DefaultProfile = p; }
        public Profile ActiveProfile { get; }
        public Profile DefaultProfile { get; }
    }
    public class ProjectsClass : Items<Project>, Projects { public ProjectsClass(IEnumerable<Project> i) : base(i) { } }
    public class ResourcesClass : Items<Resource>, Resources, UniqueIDIndex<Resource>
    {
        public ResourcesClass(IEnumerable<Resource> i) : base(i) { }
        public UniqueIDIndex<Resource> UniqueID => this;
        Resource UniqueIDIndex<Resource>.this[object UniqueID] => List.FirstOrDefault(r => r.UniqueID == Convert.ToInt32(UniqueID)) ?? throw new System.Runtime.InteropServices.COMException("The argument value is not valid.");
    }
    public class SplitPartClass : SplitPart
    {
        internal TaskClass Task;
        public object Start { get; set; }
        public object Finish { get; set; }
        public void Delete() => Task.Parts?.Remove(this);
    }
    public class SplitPartsClass : Items<SplitPart>, SplitParts { public SplitPartsClass(IEnumerable<SplitPart> i) : base(i) { } }
    public class SubprojectsClass : Items<Subproject>, Subprojects { public SubprojectsClass(IEnumerable<Subproject> i) : base(i) { } }
    public class TableClass : NamedItem, Table { public void Delete() => ApplicationClass.RemoveTable(this); }
    public class TablesClass : Items<Table>, Tables { public TablesClass(IEnumerable<Table> i) : base(i) { } }
    public class TaskDependenciesClass : Items<TaskDependency>, TaskDependencies { public TaskDependenciesClass(IEnumerable<TaskDependency> i) : base(i) { } }
    public class TimeScaleValueClass : TimeScaleValue
    {
        public object StartDate { get; set; }
        public object EndDate { get; set; }
        public object Value { get; set; } = "";
    }
    public class TimeScaleValuesClass : Items<TimeScaleValue>, TimeScaleValues
    {
        /// <summary>One empty value per period from start to end; values given are kept with the item for that period.</summary>
        internal TimeScaleValuesClass(FieldItem owner, object start, object end, object type, PjTimescaleUnit unit, int count) : base(new List<TimeScaleValue>())
        {
            // Any unit other than days steps by 7 days here. Months, quarters, years, hours and
            // minutes are all cut as weeks. MS Project cuts the range by the unit asked for.
            var step = unit == PjTimescaleUnit.pjTimescaleDays ? 1 : 7;
            for (var d = Convert.ToDateTime(start).Date; d <= Convert.ToDateTime(end); d = d.AddDays(step * Math.Max(count, 1)))
            {
                var key = "@" + type + "@" + d.ToString("s");
                if (!owner.Values.TryGetValue(key, out var v)) owner.Values[key] = v = new TimeScaleValueClass { StartDate = d, EndDate = d.AddDays(step * Math.Max(count, 1)) };
                List.Add((TimeScaleValue)v);
            }
        }
    }
    public class ViewClass : NamedItem, View, ViewSingle
    {
        public PjViewScreen Screen { get; set; }
        public PjItemType Type { get; set; }
        public void Apply() => ApplicationClass.Current.ViewApply(Name);
        public void Delete() => ApplicationClass.ViewList.Remove(this);
    }
    public class ViewsClass : Items<View>, Views { public ViewsClass(IEnumerable<View> i) : base(i) { } }
    public class ViewsSingleClass : Items<ViewSingle>, ViewsSingle { public ViewsSingleClass(IEnumerable<ViewSingle> i) : base(i) { } }
    public class PaneClass : Pane { public View View() => ApplicationClass.CurrentView(); }
    public class WindowClass : Window
    {
        public string Caption { get; set; }
        public bool Visible { get; set; } = true;
        public Application Application => ApplicationClass.Current;
        public Pane TopPane { get; } = new PaneClass();
        public Pane BottomPane { get; } = new PaneClass();
    }
    public class SelectionClass : Selection
    {
        internal readonly List<TaskClass> Tasks = new List<TaskClass>();
        Tasks Selection.Tasks => Tasks.Count == 0 ? null : new TasksClass(ApplicationClass.Active, Tasks.Cast<Task>());
        internal readonly List<Resource> Resources = new List<Resource>();
        Resources Selection.Resources => Resources.Count == 0 ? null : new ResourcesClass(Resources);
        /// <summary>The field ids of the selected columns.</summary>
        internal readonly List<object> FieldIDs = new List<object>();
        public List FieldIDList => new ListClass(FieldIDs);
    }
    public class EventInfoClass : EventInfo { public bool Cancel { get; set; } }
}
