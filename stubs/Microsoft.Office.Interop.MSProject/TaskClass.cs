// Stands in for MS Project: tasks, their dependency links, resources and assignments of the stand-in.
// It keeps what it is told and answers what it holds; it does not schedule.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.MSProject
{
    public partial class TaskClass : FieldItem, Task
    {
        internal List<SplitPart> Parts;
        internal readonly DateTime Made = DateTime.Now;
        /// <summary>A task of an inserted project as its master shows it: the task of the file (Src) and its fields under the master's Unique ID.</summary>
        internal TaskClass Src, InMasterView; internal ProjectClass Master; internal int Seed;
        internal TaskClass InMaster(ProjectClass m, int seed) => InMasterView?.Master == m && InMasterView.Seed == seed ? InMasterView
            : InMasterView = new TaskClass { P = P, Values = Values, Src = this, Master = m, Seed = seed };
        public int UniqueID { get => G<int>() + Seed; set => S(value - Seed); }
        public object Finish { get => O(); set => S(value); }
        public int ID { get => P == null || this == P.Summary ? 0 : P.TaskList.IndexOf(this) + 1; set { } }
        /// <summary>An external task stands for a task of another file: that file's path, a backslash and the task's Unique ID there, as MS Project writes it.</summary>
        internal string External => ExternalTask is true && Values.TryGetValue("ExternalTaskProject", out var x) ? x as string : null;
        public string Project { get => External is string x ? Regex.Replace(x, @"\\\d+$", "") : P?.Name ?? ""; set { } }
        public string GetField(PjField FieldID) => GetText(FieldID, "pjTask");
        public void SetField(PjField FieldID, string Value) => SetText(FieldID, "pjTask", Value);

        IEnumerable<LinkClass> Preds => P.Links.Where(l => l.To == (Src ?? this));
        IEnumerable<LinkClass> Succs => P.Links.Where(l => l.From == (Src ?? this));
        /// <summary>In a master, the cross-project links that another expanded inserted project keeps with this task (its task shows as its file's path and Unique ID).</summary>
        IEnumerable<LinkClass> Joined(bool pred) => Master == null ? Enumerable.Empty<LinkClass>() : Master.Inserted.Select(s => ApplicationClass.Open(s.Subproject, false)).Where(s => s != null && s != P)
            .SelectMany(s => s.Links).Where(l => string.Equals(((TaskClass)(pred ? l.To : l.From)).External, P.FullName + "\\" + Src.UniqueID, StringComparison.OrdinalIgnoreCase));
        public TaskDependencies TaskDependencies => new TaskDependenciesClass(Preds.Concat(Succs).Cast<TaskDependency>());
        public Tasks PredecessorTasks => new TasksClass(P, Preds.Select(l => l.From));
        public Tasks SuccessorTasks => new TasksClass(P, Succs.Select(l => l.To));
        public string Predecessors { get => LinkText(Preds, true, false); set => SetLinks(value, true, false); }
        public string Successors { get => LinkText(Succs, false, false); set => SetLinks(value, false, false); }
        public string UniqueIDPredecessors { get => LinkText(Preds, true, true); set => SetLinks(value, true, true); }
        public string UniqueIDSuccessors { get => LinkText(Succs, false, true); set => SetLinks(value, false, true); }

        public Tasks OutlineChildren => new TasksClass(P, P.Children(this));
        public Task OutlineParent => P.Parent(this);
        public Assignments Assignments => new AssignmentsClass(P.AssignmentList.Where(a => a.TaskObj == this), this);
        public Resources Resources => new ResourcesClass(P.AssignmentList.Where(a => a.TaskObj == this).Select(a => (Resource)a.ResourceObj));
        public string ResourceNames
        {
            // Gives the resource names only, joined by commas; MS Project also shows the units in
            // brackets, as a name followed by [50%], for any units other than 100%, and joins the
            // names with the list separator.
            get => string.Join(",", P.AssignmentList.Where(a => a.TaskObj == this).Select(a => a.ResourceObj.Name));
            set
            {
                P.AssignmentList.RemoveAll(a => a.TaskObj == this);
                // Any text in brackets is thrown away, so every listed resource is assigned at
                // 100% units, while MS Project takes units such as [50%] from the text; a name not
                // yet in the project becomes a new work resource.
                foreach (var n in (value ?? "").Split(',').Select(n => Regex.Replace(n, @"\[.*\]", "").Trim()).Where(n => n.Length > 0))
                    P.AddAssignment(this, (P.ResourceList.FirstOrDefault(r => r.Name == n) ?? P.AddResource(n)).ID, null);
            }
        }
        public SplitParts SplitParts => new SplitPartsClass(Parts ?? new List<SplitPart> { new SplitPartClass { Task = this, Start = Start, Finish = Finish } });
        public StartDriver StartDriver => new StartDriverClass(this);
        public Calendar CalendarObject => P.CalendarList.FirstOrDefault(c => c.Name == Calendar) ?? P.Calendar;

        public void Delete() => P.DeleteTask(this);
        public void LinkPredecessors(object Tasks, object Link = null, object Lag = null) { foreach (var t in P.TasksOf(Tasks)) P.Link(t, this, Link, Lag); }
        public void LinkSuccessors(object Tasks, object Link = null, object Lag = null) { foreach (var t in P.TasksOf(Tasks)) P.Link(this, t, Link, Lag); }
        public void UnlinkPredecessors(object Tasks) { var ts = P.TasksOf(Tasks).ToList(); P.Links.RemoveAll(l => l.To == this && ts.Contains(l.From)); }
        public void UnlinkSuccessors(object Tasks) { var ts = P.TasksOf(Tasks).ToList(); P.Links.RemoveAll(l => l.From == this && ts.Contains(l.To)); }
        public void OutlineShowSubTasks() => Values["OutlineShowing"] = true;

        /// <summary>Keeps the split as two parts: start to StartSplitOn and EndSplitOn to finish.</summary>
        public void Split(object StartSplitOn, object EndSplitOn)
        {
            Parts = new List<SplitPart> { new SplitPartClass { Task = this, Start = Start, Finish = StartSplitOn }, new SplitPartClass { Task = this, Start = EndSplitOn, Finish = Finish } };
        }

        public TimeScaleValues TimeScaleData(object StartDate, object EndDate, PjTaskTimescaledData Type = PjTaskTimescaledData.pjTaskTimescaledActualWork, PjTimescaleUnit TimeScaleUnit = PjTimescaleUnit.pjTimescaleDays, int Count = 1)
            => new TimeScaleValuesClass(this, StartDate, EndDate, Type, TimeScaleUnit, Count);

        string LinkText(IEnumerable<LinkClass> links, bool pred, bool uid) => string.Join(",", links.Concat(Joined(pred)).Select(l =>
        {
            var t = (TaskClass)(pred ? l.From : l.To);
            var lag = l.LagMinutes;
            var s = t.External ?? (l.P != P ? l.P.FullName + "\\" + t.UniqueID : (uid ? t.UniqueID : t.ID).ToString());
            if (l.Type != PjTaskLinkType.pjFinishToStart || lag != 0) s += LinkClass.Abbrev(l.Type);
            return lag == 0 ? s : s + (lag > 0 ? "+" : "-") + Field.FormatDuration(Math.Abs(lag), P.MinutesPerDay);
        }).Distinct());

        /// <summary>Replaces the links with those of a text like "3,5SS+2 days,7FF-1d" (IDs or unique IDs; path\UID for an external task of the project).</summary>
        void SetLinks(string text, bool pred, bool uid)
        {
            P.Links.RemoveAll(l => (pred ? l.To : l.From) == this);
            foreach (var part in (text ?? "").Split(','))
            {
                var m = Regex.Match(part.Trim(), @"^(.*\\)?(\d+)\s*(FS|SS|FF|SF)?\s*([-+].*)?$", RegexOptions.IgnoreCase);
                if (!m.Success) continue;
                var id = int.Parse(m.Groups[2].Value);
                var other = m.Groups[1].Success ? P.TaskList.FirstOrDefault(t => string.Equals(t.External, m.Groups[1].Value + id, StringComparison.OrdinalIgnoreCase))
                    : uid ? P.TaskList.FirstOrDefault(t => t.UniqueID == id) : P.TaskByID(id);
                if (other == null) continue;
                var type = m.Groups[3].Success ? LinkClass.FromAbbrev(m.Groups[3].Value) : PjTaskLinkType.pjFinishToStart;
                var lag = m.Groups[4].Success ? m.Groups[4].Value.Replace("+", "").Replace(" ", "") : null;
                if (pred) P.Link(other, this, type, lag); else P.Link(this, other, type, lag);
            }
        }
    }

    /// <summary>Working minutes between two dates on the task's calendar.</summary>
    public class StartDriverClass : StartDriver
    {
        readonly TaskClass t;
        public StartDriverClass(TaskClass t) { this.t = t; }
        public double this[object StartDate, object FinishDate] => ((CalendarClass)t.CalendarObject).WorkMinutes(Convert.ToDateTime(StartDate), Convert.ToDateTime(FinishDate));
    }

    public class LinkClass : TaskDependency
    {
        internal ProjectClass P;
        public Task From { get; internal set; }
        public Task To { get; internal set; }
        public Task Parent => To;
        public PjTaskLinkType Type { get; set; } = PjTaskLinkType.pjFinishToStart;
        public PjFormatUnit LagType { get; set; } = PjFormatUnit.pjDays;
        internal int LagMinutes;
        /// <summary>Lag in minutes; a text such as "2d" or "-4h" is read as a duration.</summary>
        public object Lag { get => LagMinutes; set => LagMinutes = value is string s ? Field.ParseDuration(s, P.MinutesPerDay) : Convert.ToInt32(value ?? 0); }
        public Application Application => ApplicationClass.Current;
        public void Delete() => P.Links.Remove(this);
        internal static string Abbrev(PjTaskLinkType t) => t == PjTaskLinkType.pjFinishToFinish ? "FF" : t == PjTaskLinkType.pjStartToStart ? "SS" : t == PjTaskLinkType.pjStartToFinish ? "SF" : "FS";
        internal static PjTaskLinkType FromAbbrev(string s) => (PjTaskLinkType)Array.IndexOf(new[] { "FF", "FS", "SF", "SS" }, s.ToUpperInvariant());
    }

    public partial class ResourceClass : FieldItem, Resource
    {
        public int ID { get => P.ResourceList.IndexOf(this) + 1; set { } }
        public string Project { get => P?.Name ?? ""; set { } }
        public Assignments Assignments => new AssignmentsClass(P.AssignmentList.Where(a => a.ResourceObj == this));
        public Calendar Calendar => P.CalendarList.FirstOrDefault(c => c.Name == BaseCalendar) ?? P.Calendar;
        public string GetField(PjField FieldID) => GetText(FieldID, "pjResource");
        public void SetField(PjField FieldID, string Value) => SetText(FieldID, "pjResource", Value);
        public void Delete() { P.AssignmentList.RemoveAll(a => a.ResourceObj == this); P.ResourceList.Remove(this); }
        public TimeScaleValues TimeScaleData(object StartDate, object EndDate, PjResourceTimescaledData Type = PjResourceTimescaledData.pjResourceTimescaledBaselineWork, PjTimescaleUnit TimeScaleUnit = PjTimescaleUnit.pjTimescaleDays, int Count = 1)
            => new TimeScaleValuesClass(this, StartDate, EndDate, Type, TimeScaleUnit, Count);
    }

    public partial class AssignmentClass : FieldItem, Assignment
    {
        /// <summary>MS Project gives assignment Unique IDs with this added to the number that the file keeps.</summary>
        internal const int Offset = 2097152;
        internal TaskClass TaskObj;
        internal ResourceClass ResourceObj;
        public Task Task => TaskObj;
        public Resource Resource => ResourceObj;
        public int TaskUniqueID { get => TaskObj.UniqueID; set => TaskObj = P.TaskList.First(t => t.UniqueID == value); }
        public int ResourceUniqueID { get => ResourceObj.UniqueID; set => ResourceObj = P.ResourceList.First(r => r.UniqueID == value); }
        public int TaskID { get => TaskObj.ID; set => TaskObj = P.TaskByID(value); }
        public int ResourceID { get => ResourceObj.ID; set => ResourceObj = P.ResourceList[value - 1]; }
        public string TaskName { get => TaskObj.Name; set => TaskObj.Name = value; }
        public string ResourceName { get => ResourceObj.Name; set => ResourceObj = P.ResourceList.First(r => r.Name == value); }
        public string GetField(PjAssignmentField FieldID) => GetText(FieldID, "pjAssignment");
        public void Delete() => P.AssignmentList.Remove(this);
        public TimeScaleValues TimeScaleData(object StartDate, object EndDate, PjAssignmentTimescaledData Type = PjAssignmentTimescaledData.pjAssignmentTimescaledActualWork, PjTimescaleUnit TimeScaleUnit = PjTimescaleUnit.pjTimescaleDays, int Count = 1)
            => new TimeScaleValuesClass(this, StartDate, EndDate, Type, TimeScaleUnit, Count);
    }

    public class TasksClass : Items<Task>, Tasks, UniqueIDIndex<Task>
    {
        readonly ProjectClass p;
        public TasksClass(ProjectClass p, IEnumerable<Task> tasks) : base(tasks) { this.p = p; }
        public Application Application => ApplicationClass.Current;
        public UniqueIDIndex<Task> UniqueID => this;
        /// <summary>Task 0 is the project summary task, as in MS Project.</summary>
        public new Task this[object Index] => Index is int i && i == 0 ? p.ProjectSummaryTask : base[Index];
        Task UniqueIDIndex<Task>.this[object UniqueID] => List.FirstOrDefault(t => t.UniqueID == Convert.ToInt32(UniqueID)) ?? throw new System.Runtime.InteropServices.COMException("The argument value is not valid.");
        /// <summary>Adds a task to the project, before the task of ID Before or at the end.</summary>
        public Task Add(object Name = null, object Before = null)
        {
            var t = p.AddTask(Name as string ?? "", Before == null || Before == Type.Missing ? (int?)null : Convert.ToInt32(Before));
            if (!ReferenceEquals(List, p.TaskList)) List.Add(t);
            return t;
        }
    }
}
