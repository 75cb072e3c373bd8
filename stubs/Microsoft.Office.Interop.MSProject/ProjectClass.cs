// Stands in for MS Project: an open project of the stand-in, with its tasks, links, resources,
// assignments, calendars, views, groups and document properties, read from and written to
// Microsoft Project XML (see Mspdi.cs); a master also shows the tasks of its expanded inserted
// projects. It keeps what it is told; it does not schedule.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.MSProject
{
    public partial class ProjectClass : Project
    {
        internal readonly List<TaskClass> TaskList = new List<TaskClass>();
        internal readonly List<LinkClass> Links = new List<LinkClass>();
        internal readonly List<ResourceClass> ResourceList = new List<ResourceClass>();
        internal readonly List<AssignmentClass> AssignmentList = new List<AssignmentClass>();
        internal readonly List<CalendarClass> CalendarList = new List<CalendarClass>();
        /// <summary>Aliases of custom fields by field id (Microsoft Project XML ExtendedAttributes).</summary>
        internal readonly Dictionary<int, string> Aliases = new Dictionary<int, string>();
        internal readonly TaskClass Summary;
        internal readonly TaskGroupsClass Groups;
        internal CalendarClass Cal;

        public ProjectClass(string fullName)
        {
            FullName = fullName ?? "Project1";
            Name = Path.GetFileName(FullName);
            Summary = new TaskClass { P = this, Name = Path.GetFileNameWithoutExtension(Name), UniqueID = 0 };
            Summary.Values["OutlineLevel"] = (short)0;
            Summary.Summary = true;
            Groups = new TaskGroupsClass(this);
            Cal = CalendarClass.Standard(this);
            CalendarList.Add(Cal);
            HoursPerDay = 8; HoursPerWeek = 40; DaysPerMonth = 20; ScheduleFromStart = true; CurrencySymbol = "$"; CurrencyDigits = 2;
            CurrentDate = DateTime.Today;
            ((DocumentPropertyCollection)BuiltinDocumentProperties).Add("Title", false, MsoDocProperties.msoPropertyTypeString, Summary.Name);
        }

        internal double MinutesPerDay => HoursPerDay * 60;
        public Application Application => ApplicationClass.Current;
        public string Name { get; set; }
        public string FullName { get; internal set; }
        public Task ProjectSummaryTask => Summary;
        public Tasks Tasks => new TasksClass(this, TaskList.SelectMany(Shown).Cast<Task>());
        public Resources Resources => new ResourcesClass(ResourceList.Cast<Resource>());
        public Calendars BaseCalendars => new CalendarsClass(CalendarList.Cast<Calendar>());
        public Calendar Calendar => Cal;
        public object BuiltinDocumentProperties { get; } = new DocumentPropertyCollection();
        public object CustomDocumentProperties { get; } = new DocumentPropertyCollection();
        public Subprojects Subprojects => new SubprojectsClass(TaskList.Where(t => t.Subproject != "").Select(t => (Subproject)new SubprojectClass(t)));
        public Views Views => ApplicationClass.Current.GlobalViews;
        public ViewsSingle ViewsSingle => new ViewsSingleClass(ApplicationClass.ViewList.Cast<ViewSingle>());
        public List TaskViewList => new ListClass(ApplicationClass.ViewList.Select(v => (object)v.Name));
        public string CurrentView => ApplicationClass.CurrentView().Name;
        public string CurrentGroup { get; set; } = "No Group";
        public string CurrentTable { get; set; } = "Entry";
        public TaskGroups2 TaskGroups2 => Groups;
        public OutlineCodes OutlineCodes { get; } = new OutlineCodesClass();
        public Microsoft.Vbe.Interop.VBProject VBProject { get; } = new Microsoft.Vbe.Interop.VBProjectClass();

        public object ProjectStart { get; set; }
        public object ProjectFinish { get; set; }
        public object CurrentDate { get; set; }
        public object StatusDate { get; set; } = "NA";
        public object BaselineStart { get; set; } = "NA";
        public object BaselineFinish { get; set; } = "NA";
        public object ActualStart => TaskList.Select(t => t.ActualStart).OfType<DateTime>().DefaultIfEmpty().Min() is DateTime d && d != default ? d : (object)"NA";
        public object ActualFinish => TaskList.Count > 0 && TaskList.All(t => t.ActualFinish is DateTime) ? TaskList.Max(t => (DateTime)t.ActualFinish) : (object)"NA";
        public bool ScheduleFromStart { get; set; }
        public short MinuteLabelDisplay { get; set; }
        public short HourLabelDisplay { get; set; }
        public short DayLabelDisplay { get; set; }
        public short WeekLabelDisplay { get; set; }
        public short MonthLabelDisplay { get; set; }
        public bool SpaceBeforeTimeLabels { get; set; }
        public PjTaskFixedType DefaultTaskType { get; set; }
        public bool DefaultEffortDriven { get; set; }
        public PjAccrueAt DefaultFixedCostAccrual { get; set; } = PjAccrueAt.pjProrated;
        public bool ShowEstimatedDuration { get; set; }
        public string CurrencySymbol { get; set; }
        public PjPlacement CurrencySymbolPosition { get; set; }
        public short CurrencyDigits { get; set; }
        public PjUnit DefaultDurationUnits { get; set; } = PjUnit.pjDay;
        public double HoursPerDay { get; set; }
        public double HoursPerWeek { get; set; }
        public double DaysPerMonth { get; set; }
        public PjEarnedValueMethod DefaultEarnedValueMethod { get; set; }
        public bool NewTasksCreatedAsManual { get; set; }

        /// <summary>Writes the project as Microsoft Project XML, whatever format is asked for.</summary>
        public void SaveAs(object Name, PjFileFormat Format, object Backup, object ReadOnly, object TaskInformation, object Filtered, object Table, object UserID, object DatabasePassWord, object FormatID, object Map, object ClearBaseline, object ClearActuals, object ClearResourceRates, object ClearFixedCosts)
        {
            if (Name is string path && path.Length > 0) { FullName = Path.GetFullPath(path); this.Name = Path.GetFileName(path); }
            Mspdi.Write(this, FullName);
        }

        /// <summary>A task, and after an inserted project's summary, once expanded (OutlineShowSubTasks), that project's tasks as the
        /// master shows them: with Unique IDs of the master, the subproject's place shifted by 22 bits plus the Unique ID in its file.</summary>
        IEnumerable<TaskClass> Shown(TaskClass t) => new[] { t }.Concat(Expanded(t) ? ApplicationClass.Open(t.Subproject, false)?.TaskList
            .Select(x => x.InMaster(this, (TaskList.Where(s => s.Subproject != "").ToList().IndexOf(t) + 1) << 22)) ?? new TaskClass[0] : new TaskClass[0]);

        /// <summary>The summaries of the inserted projects that are expanded.</summary>
        internal IEnumerable<TaskClass> Inserted => TaskList.Where(Expanded);
        static bool Expanded(TaskClass t) => t.Subproject != "" && t.Values.TryGetValue("OutlineShowing", out var shown) && shown is true;

        internal TaskClass TaskByID(object id) { var i = Convert.ToInt32(id); return i == 0 ? Summary : i > 0 && i <= TaskList.Count ? TaskList[i - 1] : null; }

        internal IEnumerable<TaskClass> TasksOf(object tasks) => tasks is TaskClass t ? new[] { t } : tasks is IEnumerable e ? e.OfType<TaskClass>() : Enumerable.Empty<TaskClass>();

        internal IEnumerable<Task> Children(TaskClass t)
        {
            var i = t == Summary ? -1 : TaskList.IndexOf(t);
            for (var j = i + 1; j < TaskList.Count && TaskList[j].OutlineLevel > t.OutlineLevel; j++)
                if (TaskList[j].OutlineLevel == t.OutlineLevel + 1) yield return TaskList[j];
        }

        internal Task Parent(TaskClass t)
        {
            if (t == Summary) return null;
            for (var j = TaskList.IndexOf(t) - 1; j >= 0; j--)
                if (TaskList[j].OutlineLevel < t.OutlineLevel) return TaskList[j];
            return Summary;
        }

        internal TaskClass AddTask(string name, int? beforeId)
        {
            // The new Unique ID is one above the highest still in the list, so deleting the
            // last-added task and then adding another gives that number out again; MS Project
            // keeps counting instead and does not hand out a deleted task's Unique ID again.
            var t = new TaskClass { P = this, Name = name, UniqueID = TaskList.Select(x => x.UniqueID).DefaultIfEmpty(0).Max() + 1 };
            var at = beforeId.HasValue && beforeId.Value >= 1 && beforeId.Value <= TaskList.Count ? beforeId.Value - 1 : TaskList.Count;
            t.OutlineLevel = at < TaskList.Count ? TaskList[at].OutlineLevel : TaskList.Count > 0 ? TaskList[at - 1].OutlineLevel : (short)1;
            t.Manual = NewTasksCreatedAsManual;
            TaskList.Insert(at, t);
            return t;
        }

        internal void DeleteTask(TaskClass t)
        {
            // Only this one task leaves the list; if it is a summary task, its subtasks stay
            // behind, whereas MS Project deletes a summary task together with its subtasks.
            Links.RemoveAll(l => l.From == t || l.To == t);
            AssignmentList.RemoveAll(a => a.TaskObj == t);
            TaskList.Remove(t);
        }

        /// <summary>Links two tasks, or changes type and lag of their existing link.</summary>
        internal LinkClass Link(TaskClass from, TaskClass to, object type, object lag)
        {
            var l = Links.FirstOrDefault(x => x.From == from && x.To == to);
            if (l == null) Links.Add(l = new LinkClass { P = this, From = from, To = to });
            if (type != null && type != Type.Missing) l.Type = (PjTaskLinkType)Convert.ToInt32(type);
            if (lag != null && lag != Type.Missing) l.Lag = lag;
            return l;
        }

        internal ResourceClass AddResource(string name)
        {
            // Resource Unique IDs are taken the same way as task ones, one above the current
            // highest, so the number of a deleted last resource comes back here, unlike in MS
            // Project.
            var r = new ResourceClass { P = this, Name = name, UniqueID = ResourceList.Select(x => x.UniqueID).DefaultIfEmpty(0).Max() + 1, Type = PjResourceTypes.pjResourceTypeWork };
            ResourceList.Add(r);
            return r;
        }

        internal Assignment AddAssignment(TaskClass t, object resourceId, object units)
        {
            var a = new AssignmentClass { P = this, TaskObj = t, ResourceObj = ResourceList[Convert.ToInt32(resourceId) - 1], UniqueID = AssignmentList.Select(x => x.UniqueID).DefaultIfEmpty(AssignmentClass.Offset).Max() + 1 };
            a.Values["Units"] = units == null || units == Type.Missing ? 1d : Convert.ToDouble(units);
            AssignmentList.Add(a);
            return a;
        }
    }

    public class SubprojectClass : Subproject
    {
        readonly TaskClass t;
        public SubprojectClass(TaskClass t) { this.t = t; }
        public Task InsertedProjectSummary => t;
        public string Path { get => t.Subproject; set => t.Subproject = value; }
        /// <summary>The inserted project: the open one of that path, else opened from its file.</summary>
        public Project SourceProject => ApplicationClass.Open(Path, false);
    }
}

namespace Microsoft.Vbe.Interop
{
    /// <summary>The VBA project of a stand-in project: it holds no modules.</summary>
    public class VBProjectClass : VBProject
    {
        public VBComponents VBComponents { get; } = new VBComponentsClass();
        class VBComponentsClass : System.Collections.Generic.List<VBComponent>, VBComponents { public VBComponent this[object Index] => this[System.Convert.ToInt32(Index) - 1]; }
    }
}
