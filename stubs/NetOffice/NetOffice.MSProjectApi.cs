// Stands in for NetOffice's MSProjectApi (NetOffice.MSProjectApi): thin wrappers over the MS Project interop stand-in
// (stubs/Microsoft.Office.Interop.MSProject); a new Application attaches to its running instance.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using NetOffice.MSProjectApi.Enums;
using MSP = Microsoft.Office.Interop.MSProject;

namespace NetOffice.MSProjectApi
{
    /// <summary>
    /// Each wrapper keeps one interop object in a readonly field and forwards its members to it,
    /// and every read of a child object builds a fresh wrapper. A null interop object for the
    /// active project, a selection's tasks, a task lookup or a dependency end gives null instead of
    /// a wrapper. Enum arguments are cast to the interop enums by number, so the values in the
    /// Enums namespace must match theirs. Optional object arguments left null reach MS Project as
    /// Type.Missing.
    /// </summary>
    public class Application
    {
        internal readonly MSP.Application A;
        public Application() : this(MSP.ApplicationClass.Current) { }
        internal Application(MSP.Application a) { A = a; }
        public Project ActiveProject => A.ActiveProject == null ? null : new Project(A.ActiveProject);
        public Projects Projects => new Projects(A.Projects);
        public Selection ActiveSelection => new Selection(A.ActiveSelection);
        public bool ScreenUpdating { get => A.ScreenUpdating; set => A.ScreenUpdating = value; }
        public PjCalculation Calculation { get => (PjCalculation)A.Calculation; set => A.Calculation = (MSP.PjCalculation)value; }
        public MSP.PjField FieldNameToFieldConstant(string FieldName, MSP.PjFieldType FieldType = MSP.PjFieldType.pjTask) => A.FieldNameToFieldConstant(FieldName, FieldType);
        /// <summary>
        /// Only Name and ReadOnly can be given here, whereas MS Project's FileOpenEx has further
        /// optional arguments such as Password.
        /// </summary>
        public bool FileOpenEx(object Name = null, object ReadOnly = null) => A.FileOpenEx(Name ?? Type.Missing, ReadOnly ?? Type.Missing);
        /// <summary>
        /// Only Save can be given here, whereas MS Project's FileCloseEx also takes NoAuto and
        /// CheckIn.
        /// </summary>
        public bool FileCloseEx(PjSaveType Save = PjSaveType.pjPromptSave) => A.FileCloseEx((MSP.PjSaveType)Save);
        public bool WindowActivate(object WindowName = null, object DialogID = null, object TopPane = null) => A.WindowActivate(WindowName ?? Type.Missing, DialogID ?? Type.Missing, TopPane ?? Type.Missing);
        public bool WindowHide(object Name = null) => A.WindowHide(Name ?? Type.Missing);
        public bool SelectBeginning(object Extend = null) => A.SelectBeginning(Extend ?? Type.Missing);
        /// <summary>
        /// Only one condition can be set here: Operation, Test2 and Criteria2, which MS Project's
        /// SetAutoFilter also takes, are always sent as Type.Missing.
        /// </summary>
        public bool SetAutoFilter(object FieldName, MSP.PjAutoFilterType FilterType = MSP.PjAutoFilterType.pjAutoFilterClear, object Test1 = null, object Criteria1 = null)
            => A.SetAutoFilter(FieldName, FilterType, Test1 ?? Type.Missing, Criteria1 ?? Type.Missing, Type.Missing, Type.Missing, Type.Missing);
        public bool SelectAll() => A.SelectAll();
        public bool ViewApply(string Name) => A.ViewApply(Name);
        public bool SummaryTasksShow(object Show = null) => A.SummaryTasksShow(Show ?? Type.Missing);
        public bool OutlineShowAllTasks() => A.OutlineShowAllTasks();
        public bool GroupApply(string Name) => A.GroupApply(Name);
        public bool FilterApply(string Name) => A.FilterApply(Name);
        public void Quit(PjSaveType SaveChanges = PjSaveType.pjPromptSave) => A.Quit((MSP.PjSaveType)SaveChanges);
    }

    public class Selection
    {
        readonly MSP.Selection S;
        internal Selection(MSP.Selection s) { S = s; }
        public Tasks Tasks => S.Tasks == null ? null : new Tasks(S.Tasks);
    }

    public class Projects : IEnumerable<Project>
    {
        readonly MSP.Projects P;
        internal Projects(MSP.Projects p) { P = p; }
        public int Count => P.Count;
        public Project this[object Index] => new Project(P[Index]);
        public IEnumerator<Project> GetEnumerator() => P.Cast<MSP.Project>().Select(p => new Project(p)).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Project
    {
        internal readonly MSP.Project P;
        internal Project(MSP.Project p) { P = p; }
        public Application Application => new Application(P.Application);
        public string Name => P.Name;
        public string FullName => P.FullName;
        public object StatusDate { get => P.StatusDate; set => P.StatusDate = value; }
        public Tasks Tasks => new Tasks(P.Tasks);
        public string CurrentView => P.CurrentView;
        public object TaskViewList => P.TaskViewList;
        public object BuiltinDocumentProperties => P.BuiltinDocumentProperties;
    }

    public class Tasks : IEnumerable<Task>
    {
        readonly MSP.Tasks T;
        internal Tasks(MSP.Tasks t) { T = t; }
        public int Count => T.Count;
        public Task this[object Index] => Task.Of(T[Index]);
        public Task UniqueID(object Index) => Task.Of(T.UniqueID[Index]);
        // Blank rows of a project come back as null, as in NetOffice.
        public IEnumerator<Task> GetEnumerator() => T.Cast<MSP.Task>().Select(Task.Of).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class TaskDependency
    {
        readonly MSP.TaskDependency D;
        internal TaskDependency(MSP.TaskDependency d) { D = d; }
        public Task From => Task.Of(D.From);
        public Task To => Task.Of(D.To);
        public PjTaskLinkType Type { get => (PjTaskLinkType)D.Type; set => D.Type = (MSP.PjTaskLinkType)value; }
        public object Lag { get => D.Lag; set => D.Lag = value; }
    }

    public class Task
    {
        readonly MSP.Task T;
        Task(MSP.Task t) { T = t; }
        internal static Task Of(MSP.Task t) => t == null ? null : new Task(t);
        public Application Application => new Application(T.Application);
        public string GetField(MSP.PjField FieldID) => T.GetField(FieldID);
        public void SetField(MSP.PjField FieldID, string Value) => T.SetField(FieldID, Value);
        public IEnumerable<TaskDependency> TaskDependencies => T.TaskDependencies.Cast<MSP.TaskDependency>().Select(d => new TaskDependency(d));
        public int UniqueID => T.UniqueID;
        public object Finish { get => T.Finish; set => T.Finish = value; }
        public string Name { get => T.Name; set => T.Name = value; }
        public object Milestone { get => T.Milestone; set => T.Milestone = value; }
        public object Summary { get => T.Summary; set => T.Summary = value; }
        public object PercentComplete { get => T.PercentComplete; set => T.PercentComplete = value; }
        public object PhysicalPercentComplete { get => T.PhysicalPercentComplete; set => T.PhysicalPercentComplete = value; }
        public object PercentWorkComplete { get => T.PercentWorkComplete; set => T.PercentWorkComplete = value; }
        public object Start { get => T.Start; set => T.Start = value; }
        public object Duration { get => T.Duration; set => T.Duration = value; }
        public object ScheduledDuration { get => T.ScheduledDuration; set => T.ScheduledDuration = value; }
        public object Resume { get => T.Resume; set => T.Resume = value; }
        public object Deadline { get => T.Deadline; set => T.Deadline = value; }
        public object EarlyStart { get => T.EarlyStart; set => T.EarlyStart = value; }
        public object EarlyFinish { get => T.EarlyFinish; set => T.EarlyFinish = value; }
        public object LateStart { get => T.LateStart; set => T.LateStart = value; }
        public object LateFinish { get => T.LateFinish; set => T.LateFinish = value; }
        public object BaselineStart { get => T.BaselineStart; set => T.BaselineStart = value; }
        public object BaselineFinish { get => T.BaselineFinish; set => T.BaselineFinish = value; }
        public string UniqueIDSuccessors { get => T.UniqueIDSuccessors; set => T.UniqueIDSuccessors = value; }
        public string UniqueIDPredecessors { get => T.UniqueIDPredecessors; set => T.UniqueIDPredecessors = value; }
        public object Start1 { get => T.Start1; set => T.Start1 = value; }
        public object Start2 { get => T.Start2; set => T.Start2 = value; }
        public object Start3 { get => T.Start3; set => T.Start3 = value; }
        public object Start4 { get => T.Start4; set => T.Start4 = value; }
        public object Start5 { get => T.Start5; set => T.Start5 = value; }
        public object Start6 { get => T.Start6; set => T.Start6 = value; }
        public object Start7 { get => T.Start7; set => T.Start7 = value; }
        public object Start8 { get => T.Start8; set => T.Start8 = value; }
        public object Start9 { get => T.Start9; set => T.Start9 = value; }
        public object Start10 { get => T.Start10; set => T.Start10 = value; }
        public object Finish1 { get => T.Finish1; set => T.Finish1 = value; }
        public object Finish2 { get => T.Finish2; set => T.Finish2 = value; }
        public object Finish3 { get => T.Finish3; set => T.Finish3 = value; }
        public object Finish4 { get => T.Finish4; set => T.Finish4 = value; }
        public object Finish5 { get => T.Finish5; set => T.Finish5 = value; }
        public object Finish6 { get => T.Finish6; set => T.Finish6 = value; }
        public object Finish7 { get => T.Finish7; set => T.Finish7 = value; }
        public object Finish8 { get => T.Finish8; set => T.Finish8 = value; }
        public object Finish9 { get => T.Finish9; set => T.Finish9 = value; }
        public object Finish10 { get => T.Finish10; set => T.Finish10 = value; }
        public object Date1 { get => T.Date1; set => T.Date1 = value; }
        public object Date2 { get => T.Date2; set => T.Date2 = value; }
        public object Date3 { get => T.Date3; set => T.Date3 = value; }
        public object Date4 { get => T.Date4; set => T.Date4 = value; }
        public object Date5 { get => T.Date5; set => T.Date5 = value; }
        public object Date6 { get => T.Date6; set => T.Date6 = value; }
        public object Date7 { get => T.Date7; set => T.Date7 = value; }
        public object Date8 { get => T.Date8; set => T.Date8 = value; }
        public object Date9 { get => T.Date9; set => T.Date9 = value; }
        public object Date10 { get => T.Date10; set => T.Date10 = value; }
        public object Baseline1Start { get => T.Baseline1Start; set => T.Baseline1Start = value; }
        public object Baseline2Start { get => T.Baseline2Start; set => T.Baseline2Start = value; }
        public object Baseline3Start { get => T.Baseline3Start; set => T.Baseline3Start = value; }
        public object Baseline4Start { get => T.Baseline4Start; set => T.Baseline4Start = value; }
        public object Baseline5Start { get => T.Baseline5Start; set => T.Baseline5Start = value; }
        public object Baseline6Start { get => T.Baseline6Start; set => T.Baseline6Start = value; }
        public object Baseline7Start { get => T.Baseline7Start; set => T.Baseline7Start = value; }
        public object Baseline8Start { get => T.Baseline8Start; set => T.Baseline8Start = value; }
        public object Baseline9Start { get => T.Baseline9Start; set => T.Baseline9Start = value; }
        public object Baseline10Start { get => T.Baseline10Start; set => T.Baseline10Start = value; }
        public object Baseline1Finish { get => T.Baseline1Finish; set => T.Baseline1Finish = value; }
        public object Baseline2Finish { get => T.Baseline2Finish; set => T.Baseline2Finish = value; }
        public object Baseline3Finish { get => T.Baseline3Finish; set => T.Baseline3Finish = value; }
        public object Baseline4Finish { get => T.Baseline4Finish; set => T.Baseline4Finish = value; }
        public object Baseline5Finish { get => T.Baseline5Finish; set => T.Baseline5Finish = value; }
        public object Baseline6Finish { get => T.Baseline6Finish; set => T.Baseline6Finish = value; }
        public object Baseline7Finish { get => T.Baseline7Finish; set => T.Baseline7Finish = value; }
        public object Baseline8Finish { get => T.Baseline8Finish; set => T.Baseline8Finish = value; }
        public object Baseline9Finish { get => T.Baseline9Finish; set => T.Baseline9Finish = value; }
        public object Baseline10Finish { get => T.Baseline10Finish; set => T.Baseline10Finish = value; }
        public double Number1 { get => T.Number1; set => T.Number1 = value; }
        public double Number2 { get => T.Number2; set => T.Number2 = value; }
        public double Number3 { get => T.Number3; set => T.Number3 = value; }
        public double Number4 { get => T.Number4; set => T.Number4 = value; }
        public double Number5 { get => T.Number5; set => T.Number5 = value; }
        public double Number6 { get => T.Number6; set => T.Number6 = value; }
        public double Number7 { get => T.Number7; set => T.Number7 = value; }
        public double Number8 { get => T.Number8; set => T.Number8 = value; }
        public double Number9 { get => T.Number9; set => T.Number9 = value; }
        public double Number10 { get => T.Number10; set => T.Number10 = value; }
        public double Number11 { get => T.Number11; set => T.Number11 = value; }
        public double Number12 { get => T.Number12; set => T.Number12 = value; }
        public double Number13 { get => T.Number13; set => T.Number13 = value; }
        public double Number14 { get => T.Number14; set => T.Number14 = value; }
        public double Number15 { get => T.Number15; set => T.Number15 = value; }
        public double Number16 { get => T.Number16; set => T.Number16 = value; }
        public double Number17 { get => T.Number17; set => T.Number17 = value; }
        public double Number18 { get => T.Number18; set => T.Number18 = value; }
        public double Number19 { get => T.Number19; set => T.Number19 = value; }
        public double Number20 { get => T.Number20; set => T.Number20 = value; }
    }
}

namespace NetOffice.MSProjectApi.Enums
{
    public enum PjCalculation { pjManual = 0, pjAutomatic = -1 }
    public enum PjSaveType { pjDoNotSave = 0, pjSave = 1, pjPromptSave = 2 }
    public enum PjTaskLinkType { pjFinishToFinish = 0, pjFinishToStart = 1, pjStartToFinish = 2, pjStartToStart = 3 }
}
