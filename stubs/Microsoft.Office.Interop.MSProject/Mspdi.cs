// Stands in for MS Project's Microsoft Project XML (MSPDI) open and save: project data, calendars,
// tasks (fields, baselines, extended attributes, predecessor links, external tasks of cross-project links), resources,
// assignments (their Unique IDs with MS Project's offset of 2097152 while open) and the custom document properties (in a CustomProperties element of the stand-in's own).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.Office.Interop.MSProject
{
    public static class Mspdi
    {
        static readonly XNamespace ns = "http://schemas.microsoft.com/project";
        /// <summary>Task elements kept as fields, in schema order; durations are ISO, slack in tenths of minutes.</summary>
        static readonly string[] taskFields = { "Name", "Active", "Manual", "Type", "Contact", "WBS", "OutlineNumber", "OutlineLevel", "Priority", "Start", "Finish", "Duration", "Work",
            "Estimated", "Milestone", "Summary", "Critical", "ExternalTask", "ExternalTaskProject", "EarlyStart", "EarlyFinish", "LateStart", "LateFinish", "FreeSlack", "TotalSlack",
            "FixedCost", "PercentComplete", "PercentWorkComplete", "Cost", "ActualStart", "ActualDuration", "ActualFinish", "ActualWork", "ActualCost", "RemainingDuration",
            "ConstraintType", "ConstraintDate", "Deadline", "Notes" };
        /// <summary>
        /// Only the element names in these lists and in the task list above are read and written
        /// back. Any other element of a task, resource or assignment in an MS Project file is
        /// dropped on a round trip through this stub, while MS Project keeps them all.
        /// </summary>
        static readonly string[] resourceFields = { "Name", "Type", "Initials", "Group", "Code", "MaxUnits", "StandardRate", "OvertimeRate", "CostPerUse", "Notes" };
        static readonly string[] assignmentFields = { "PercentWorkComplete", "Cost", "Finish", "Start", "Units", "Work", "Notes" };

        public static ProjectClass Read(string path)
        {
            var x = XDocument.Load(path).Root;
            string V(XElement e, string n) => e.Element(ns + n)?.Value;
            var p = new ProjectClass(Path.GetFullPath(path));
            if (V(x, "MinutesPerDay") is string mpd) p.HoursPerDay = double.Parse(mpd, CultureInfo.InvariantCulture) / 60;
            if (V(x, "MinutesPerWeek") is string mpw) p.HoursPerWeek = double.Parse(mpw, CultureInfo.InvariantCulture) / 60;
            if (V(x, "DaysPerMonth") is string dpm) p.DaysPerMonth = double.Parse(dpm, CultureInfo.InvariantCulture);
            if (V(x, "ScheduleFromStart") is string sfs) p.ScheduleFromStart = sfs == "1";
            if (V(x, "CurrencySymbol") is string cs) p.CurrencySymbol = cs;
            p.ProjectStart = Date(V(x, "StartDate")); p.ProjectFinish = Date(V(x, "FinishDate"));
            p.StatusDate = Date(V(x, "StatusDate")) ?? "NA";
            p.CurrentDate = Date(V(x, "CurrentDate")) ?? DateTime.Today;
            if (V(x, "Title") is string title) ((Microsoft.Office.Core.DocumentProperties)p.BuiltinDocumentProperties)["Title"].Value = title;
            foreach (var a in x.Element(ns + "ExtendedAttributes")?.Elements() ?? Enumerable.Empty<XElement>())
                if (V(a, "Alias") is string alias) p.Aliases[int.Parse(V(a, "FieldID"))] = alias;
            foreach (var c in x.Element(ns + "CustomProperties")?.Elements() ?? Enumerable.Empty<XElement>())
            {
                // MsoDocProperties: 1 number, 2 boolean, 3 date, 4 string, 5 float
                var type = int.Parse(V(c, "Type")); var s = V(c, "Value");
                var v = type == 1 ? int.Parse(s) : type == 2 ? s == "1" : type == 3 ? DateTime.Parse(s, CultureInfo.InvariantCulture) : type == 5 ? double.Parse(s, CultureInfo.InvariantCulture) : (object)s;
                ((Microsoft.Office.Core.DocumentProperties)p.CustomDocumentProperties).Add(V(c, "Name"), false, (Microsoft.Office.Core.MsoDocProperties)type, v);
            }

            var cals = x.Element(ns + "Calendars")?.Elements().ToList() ?? new List<XElement>();
            if (cals.Count > 0) p.CalendarList.Clear();
            foreach (var c in cals)
            {
                var cal = new CalendarClass { P = p, UID = int.Parse(V(c, "UID")), Name = V(c, "Name") };
                foreach (var wd in c.Element(ns + "WeekDays")?.Elements() ?? Enumerable.Empty<XElement>())
                {
                    var times = wd.Descendants(ns + "WorkingTime").SelectMany(w => new[] { TimeSpan.Parse(V(w, "FromTime")), TimeSpan.Parse(V(w, "ToTime")) }).ToArray();
                    var type = int.Parse(V(wd, "DayType"));
                    var day = type == 0 ? new ExceptionClass { Parent = cal, Start = Date(wd.Descendants(ns + "FromDate").First().Value), Finish = Date(wd.Descendants(ns + "ToDate").First().Value) } : cal.Days[type - 1];
                    day.With(V(wd, "DayWorking") == "1" ? times : new TimeSpan[0]);
                    if (day is ExceptionClass e) cal.ExceptionList.Add(e);
                }
                foreach (var e in c.Element(ns + "Exceptions")?.Elements() ?? Enumerable.Empty<XElement>())
                {
                    var ex = new ExceptionClass { Parent = cal, Name = V(e, "Name"), Start = Date(e.Descendants(ns + "FromDate").First().Value), Finish = Date(e.Descendants(ns + "ToDate").First().Value) };
                    ex.With(V(e, "DayWorking") == "1" ? e.Descendants(ns + "WorkingTime").SelectMany(w => new[] { TimeSpan.Parse(V(w, "FromTime")), TimeSpan.Parse(V(w, "ToTime")) }).ToArray() : new TimeSpan[0]);
                    cal.ExceptionList.Add(ex);
                }
                p.CalendarList.Add(cal);
            }
            if (cals.Count == 0) p.CalendarList.Add(p.Cal);
            p.Cal = p.CalendarList.FirstOrDefault(c => c.UID.ToString() == V(x, "CalendarUID")) ?? p.CalendarList[0];
            string CalName(string uid) => p.CalendarList.FirstOrDefault(c => c.UID.ToString() == uid)?.Name;

            var byUid = new Dictionary<int, TaskClass>();
            foreach (var e in x.Element(ns + "Tasks")?.Elements() ?? Enumerable.Empty<XElement>())
            {
                if (V(e, "IsNull") == "1") continue;
                var uid = int.Parse(V(e, "UID"));
                var t = uid == 0 ? p.Summary : new TaskClass { P = p, UniqueID = uid };
                ReadFields(e, t, taskFields, p.MinutesPerDay);
                if (V(e, "SubprojectName") is string sub) t.Values["Subproject"] = sub;
                if (CalName(V(e, "CalendarUID")) is string cn) t.Values["Calendar"] = cn;
                if (V(e, "GUID") is string guid) t.Values["Guid"] = guid;
                foreach (var b in e.Elements(ns + "Baseline"))
                {
                    var n = V(b, "Number") == "0" ? "Baseline" : "Baseline" + V(b, "Number");
                    foreach (var f in new[] { "Start", "Finish", "Duration", "Work", "Cost" })
                        if (V(b, f) is string s) t.Values[n + f] = Value(s, f, p.MinutesPerDay);
                }
                ReadAttributes(e, t, "pjTask");
                if (uid != 0) p.TaskList.Add(t);
                byUid[uid] = t;
            }
            if (!p.Summary.Values.ContainsKey("Start")) { p.Summary.Values["Start"] = p.ProjectStart; p.Summary.Values["Finish"] = p.ProjectFinish; }
            foreach (var e in x.Element(ns + "Tasks")?.Elements() ?? Enumerable.Empty<XElement>())
                foreach (var l in e.Elements(ns + "PredecessorLink"))
                    if (byUid.TryGetValue(int.Parse(V(e, "UID")), out var to) && byUid.TryGetValue(int.Parse(V(l, "PredecessorUID")), out var from))
                    {
                        var link = p.Link(from, to, int.Parse(V(l, "Type") ?? "1"), (int)Math.Round(double.Parse(V(l, "LinkLag") ?? "0", CultureInfo.InvariantCulture) / 10));
                        if (V(l, "LagFormat") is string lf) link.LagType = (PjFormatUnit)int.Parse(lf);
                        if (V(l, "CrossProject") == "1" && V(l, "CrossProjectName") is string cross) (from.ExternalTask is true ? from : to).Values["ExternalTaskProject"] = cross;
                    }

            foreach (var e in x.Element(ns + "Resources")?.Elements() ?? Enumerable.Empty<XElement>())
            {
                if (V(e, "UID") == "0" || V(e, "IsNull") == "1") continue;
                var r = new ResourceClass { P = p, UniqueID = int.Parse(V(e, "UID")) };
                ReadFields(e, r, resourceFields, p.MinutesPerDay);
                if (CalName(V(e, "CalendarUID")) is string cn && cn != r.Name) r.Values["BaseCalendar"] = cn;
                ReadAttributes(e, r, "pjResource");
                p.ResourceList.Add(r);
            }
            foreach (var e in x.Element(ns + "Assignments")?.Elements() ?? Enumerable.Empty<XElement>())
            {
                var t = p.TaskList.FirstOrDefault(k => k.UniqueID.ToString() == V(e, "TaskUID"));
                var r = p.ResourceList.FirstOrDefault(k => k.UniqueID.ToString() == V(e, "ResourceUID"));
                if (t == null || r == null) continue;
                var a = new AssignmentClass { P = p, TaskObj = t, ResourceObj = r, UniqueID = int.Parse(V(e, "UID")) + AssignmentClass.Offset };
                ReadFields(e, a, assignmentFields, p.MinutesPerDay);
                p.AssignmentList.Add(a);
            }
            return p;
        }

        static void ReadFields(XElement e, FieldItem item, string[] names, double minutesPerDay)
        {
            foreach (var n in names)
                if (e.Element(ns + n)?.Value is string s) item.Values[n] = Value(s, n, minutesPerDay);
        }

        /// <summary>Extended attributes by field id: the member of that field, else the text kept under the id.</summary>
        static void ReadAttributes(XElement e, FieldItem item, string prefix)
        {
            foreach (var a in e.Elements(ns + "ExtendedAttribute"))
            {
                var id = int.Parse(a.Element(ns + "FieldID").Value);
                var s = a.Element(ns + "Value")?.Value ?? "";
                var name = Enum.IsDefined(typeof(PjField), id) ? ((PjField)id).ToString() : "";
                if (name.StartsWith(prefix) && Field.Prop(item.GetType(), name.Substring(prefix.Length)) is System.Reflection.PropertyInfo pi)
                    item.Values[pi.Name] = pi.PropertyType == typeof(bool) ? s == "1" : Value(s, pi.Name, 480);
                else item.Values["#" + id] = s;
            }
        }

        static object Date(string s) => string.IsNullOrEmpty(s) ? null : (object)DateTime.Parse(s, CultureInfo.InvariantCulture);

        static object Value(string s, string n, double minutesPerDay)
        {
            if (s.StartsWith("PT") || s.StartsWith("-PT")) { var m = XmlConvert.ToTimeSpan(s).TotalMinutes; return n.Contains("Duration") ? (object)(int)Math.Round(m) : m; }
            if (n.EndsWith("Slack")) return (int)(double.Parse(s, CultureInfo.InvariantCulture) / 10);
            if (Field.IsDate(n) && s.Contains("T")) return DateTime.Parse(s, CultureInfo.InvariantCulture);
            if (n == "OutlineLevel") return short.Parse(s);
            if (n == "Name" || n == "Notes" || n == "WBS" || n == "OutlineNumber" || n == "Contact" || n == "Subproject") return s;
            if (new[] { "Active", "Manual", "Estimated", "Milestone", "Summary", "Critical", "ExternalTask" }.Contains(n)) return s == "1";
            return double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out var d) ? (n == "Type" || n == "ConstraintType" || n == "Priority" || n.Contains("PercentComplete") ? (object)(int)d : d) : s;
        }

        static string Text(object v, string n)
        {
            switch (v)
            {
                case null: return null;
                case bool b: return b ? "1" : "0";
                case DateTime d: return d.ToString("yyyy-MM-ddTHH:mm:ss");
                case string s: return Field.IsDate(n) && s == "NA" ? null : s;
                case Enum e: return Convert.ToInt32(e).ToString();
            }
            var x = Convert.ToDouble(v, CultureInfo.InvariantCulture);
            if (n.EndsWith("Slack")) return ((long)(x * 10)).ToString();
            if (Field.IsDuration(n) || n.EndsWith("Work")) return (x < 0 ? "-" : "") + "PT" + (int)(Math.Abs(x) / 60) + "H" + (int)(Math.Abs(x) % 60) + "M0S";
            return x.ToString(CultureInfo.InvariantCulture);
        }

        static IEnumerable<XElement> Fields(FieldItem item, string[] names) =>
            names.Where(item.Values.ContainsKey).Select(n => (n, s: Text(item.Values[n], n))).Where(f => f.s != null).Select(f => new XElement(ns + f.n, f.s));

        static IEnumerable<XElement> Attributes(FieldItem item, string prefix) => item.Values
            .Where(kv => kv.Key.StartsWith("#") || System.Text.RegularExpressions.Regex.IsMatch(kv.Key, @"^(Text|Number|Flag|Date|Start|Finish|Duration|Cost|OutlineCode)\d+$") && Enum.IsDefined(typeof(PjField), prefix + kv.Key))
            .Select(kv => (id: kv.Key.StartsWith("#") ? kv.Key.Substring(1) : ((int)Enum.Parse(typeof(PjField), prefix + kv.Key)).ToString(), s: Text(kv.Value, kv.Key)))
            .Where(a => a.s != null).Select(a => new XElement(ns + "ExtendedAttribute", new XElement(ns + "FieldID", a.id), new XElement(ns + "Value", a.s)));

        public static void Write(ProjectClass p, string path)
        {
            string D(object d) => d is DateTime t ? t.ToString("yyyy-MM-ddTHH:mm:ss") : null;
            XElement E(string n, object v) => v == null ? null : new XElement(ns + n, v);
            // Every calendar is written with IsBaseCalendar 1, including ones a resource uses,
            // while MS Project writes those with 0 and a BaseCalendarUID. Exceptions are written
            // only as WeekDay entries of DayType 0 and lose their names, whereas MS Project also
            // writes an Exceptions element; Read accepts both forms.
            var cals = p.CalendarList.Select(c => new XElement(ns + "Calendar", E("UID", c.UID), E("Name", c.Name), E("IsBaseCalendar", 1),
                new XElement(ns + "WeekDays", c.Days.Select((d, i) => Day(i + 1, d, null))
                    .Concat(c.ExceptionList.Select(e => Day(0, e, new XElement(ns + "TimePeriod", E("FromDate", D(e.Start)), E("ToDate", D(e.Finish)))))))));
            var tasks = new[] { p.Summary }.Concat(p.TaskList).Select(t => new XElement(ns + "Task", E("UID", t.UniqueID), E("ID", t.ID), Fields(t, taskFields),
                E("SubprojectName", t.Values.TryGetValue("Subproject", out var sub) ? sub : null), E("CalendarUID", p.CalendarList.FirstOrDefault(c => c.Name == t.Calendar)?.UID),
                p.Links.Where(l => l.To == t).Select(l => new XElement(ns + "PredecessorLink", E("PredecessorUID", l.From.UniqueID), E("Type", (int)l.Type), E("CrossProject", Cross(l) == null ? 0 : 1), E("CrossProjectName", Cross(l)), E("LinkLag", l.LagMinutes * 10), E("LagFormat", (int)l.LagType))),
                Attributes(t, "pjTask"),
                new[] { "" }.Concat(Enumerable.Range(1, 10).Select(i => i.ToString())).Where(n => new[] { "Start", "Finish" }.Any(f => t.Values.TryGetValue("Baseline" + n + f, out var v) && v != null))
                    .Select(n => new XElement(ns + "Baseline", E("Number", n == "" ? "0" : n), new[] { "Start", "Finish", "Duration", "Work", "Cost" }.Select(f => E(f, t.Values.TryGetValue("Baseline" + n + f, out var v) ? Text(v, f) : null))))));
            var doc = new XElement(ns + "Project", E("Name", p.Name), E("Title", ((Microsoft.Office.Core.DocumentProperties)p.BuiltinDocumentProperties)["Title"].Value), E("ScheduleFromStart", p.ScheduleFromStart ? 1 : 0),
                E("StartDate", D(p.ProjectStart)), E("FinishDate", D(p.ProjectFinish)), E("CalendarUID", p.Cal.UID), E("MinutesPerDay", p.MinutesPerDay), E("MinutesPerWeek", p.HoursPerWeek * 60),
                E("DaysPerMonth", p.DaysPerMonth), E("StatusDate", D(p.StatusDate)), E("CurrentDate", D(p.CurrentDate)), E("CurrencySymbol", p.CurrencySymbol),
                new XElement(ns + "ExtendedAttributes", p.Aliases.Select(a => new XElement(ns + "ExtendedAttribute", E("FieldID", a.Key), E("FieldName", ((PjField)a.Key).ToString().Substring(6)), E("Alias", a.Value)))),
                new XElement(ns + "Calendars", cals), new XElement(ns + "Tasks", tasks),
                new XElement(ns + "Resources", p.ResourceList.Select(r => new XElement(ns + "Resource", E("UID", r.UniqueID), E("ID", r.ID), Fields(r, resourceFields), E("CalendarUID", p.CalendarList.FirstOrDefault(c => c.Name == r.BaseCalendar)?.UID), Attributes(r, "pjResource")))),
                new XElement(ns + "Assignments", p.AssignmentList.Select(a => new XElement(ns + "Assignment", E("UID", a.UniqueID - AssignmentClass.Offset), E("TaskUID", a.TaskObj.UniqueID), E("ResourceUID", a.ResourceObj.UniqueID), Fields(a, assignmentFields)))),
                new XElement(ns + "CustomProperties", ((System.Collections.IEnumerable)p.CustomDocumentProperties).Cast<Microsoft.Office.Core.DocumentProperty>()
                    .Select(c => new XElement(ns + "CustomProperty", E("Name", c.Name), E("Type", (int)c.Type), E("Value", Text(c.Value, "Value"))))));
            new XDocument(new XDeclaration("1.0", "UTF-8", "yes"), doc).Save(path);
        }

        /// <summary>The other file's path and Unique ID of a cross-project link's external task.</summary>
        static string Cross(LinkClass l) => ((TaskClass)l.From).External ?? ((TaskClass)l.To).External;

        static XElement Day(int type, DayClass d, XElement period) => new XElement(ns + "WeekDay", new XElement(ns + "DayType", type), new XElement(ns + "DayWorking", d.Working ? 1 : 0), period,
            d.Working ? new XElement(ns + "WorkingTimes", d.Shifts.Select(s => new XElement(ns + "WorkingTime", new XElement(ns + "FromTime", s.From.ToString(@"hh\:mm\:ss")), new XElement(ns + "ToTime", (s.To.TotalDays >= 1 ? TimeSpan.Zero : s.To).ToString(@"hh\:mm\:ss"))))) : null);
    }
}
