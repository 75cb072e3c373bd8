// Stands in for the MS Project members the analysis tools (012) call on projects and the application:
// the project's organizer items (task/resource tables, filters, groups) kept per project and deleted on
// request, its summary properties (kept as built-in document properties), the active cell, copy/paste,
// clearing baselines, inserting subprojects, custom field formulas and resource field writes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.MSProject
{
    public interface Filters : IEnumerable { int Count { get; } Filter this[object Index] { get; } }
    public interface TaskGroups : IEnumerable { int Count { get; } Group this[object Index] { get; } }
    public interface ResourceGroups : IEnumerable { int Count { get; } Group this[object Index] { get; } }
    public interface Cell { Task Task { get; } Resource Resource { get; } string Text { get; } }
    public interface CostRateTable { string Name { get; } PayRates PayRates { get; } }
    public interface PayRates : IEnumerable { int Count { get; } PayRate this[object Index] { get; } }
    public interface PayRate { object StandardRate { get; set; } object OvertimeRate { get; set; } object CostPerUse { get; set; } void Delete(); }

    public partial interface _IProjectDoc
    {
        Tables TaskTables { get; }
        Tables ResourceTables { get; }
        Filters TaskFilters { get; }
        Filters ResourceFilters { get; }
        TaskGroups TaskGroups { get; }
        ResourceGroups ResourceGroups { get; }
        bool DisplayProjectSummaryTask { get; set; }
        string Subject { get; set; }
        string Author { get; set; }
        string Manager { get; set; }
        string Company { get; set; }
        string Keywords { get; set; }
        string Comments { get; set; }
    }

    public partial interface _MSProject
    {
        Cell ActiveCell { get; }
        bool EditCopy();
        bool EditPaste();
        bool BaselineClear(object All = null, object From = null);
        bool ConsolidateProjects(object Filenames, object NewWindow = null, object AttachToSources = null, object HideSubtasks = null, object HideReadOnly = null, object PoolOpen = null);
        string CustomFieldGetFormula(PjCustomField FieldID);
        bool SetResourceFieldByID(object Field, object Value, object AllSelectedResources = null, object Create = null, object ResourceID = null, object ProjectName = null);
        bool FindEx(object Field, object Test, object Value, object Next, object MatchCase, object FieldID, object TestID, object FindInSummaries);
        bool SelectTaskField(object Row, object Column, object RowRelative = null, object Width = null, object Height = null, object Extend = null);
    }

    /// <summary>A named table, filter or group of a project; Delete removes it from its project's list.</summary>
    public class OrganizerItemClass : NamedItem, Table, Filter, Group
    {
        internal List<OrganizerItemClass> Owner;
        public void Delete() => Owner.Remove(this);
    }

    public class OrganizerItemsClass : Items<OrganizerItemClass>, Tables, Filters, TaskGroups, ResourceGroups
    {
        public OrganizerItemsClass(List<OrganizerItemClass> items) : base(items) { }
        Table Tables.this[object Index] => this[Index];
        Filter Filters.this[object Index] => this[Index];
        Group TaskGroups.this[object Index] => this[Index];
        Group ResourceGroups.this[object Index] => this[Index];
    }

    public class CellClass : Cell
    {
        public Task Task { get; internal set; }
        public Resource Resource { get; internal set; }
        public string Text { get; internal set; }
    }

    public partial class ProjectClass
    {
        readonly Dictionary<string, List<OrganizerItemClass>> organizer = new Dictionary<string, List<OrganizerItemClass>>();

        /// <summary>The project's items of one kind, starting with the usual built-in ones.</summary>
        internal List<OrganizerItemClass> Organizer(string kind, params string[] builtIn)
        {
            if (!organizer.TryGetValue(kind, out var list))
                organizer[kind] = list = new List<OrganizerItemClass>();
            if (list.Count == 0 && !organizer.ContainsKey(kind + "#seeded"))
            {
                organizer[kind + "#seeded"] = null;
                list.AddRange(builtIn.Select(n => new OrganizerItemClass { Name = n, Owner = list }));
            }
            return list;
        }

        /// <summary>
        /// Each kind starts with only these few names. MS Project's built-in tables, filters and
        /// groups include many more.
        /// </summary>
        public Tables TaskTables => new OrganizerItemsClass(Organizer("TaskTables", "Entry", "Schedule", "Summary", "Tracking", "Usage", "Cost", "Work"));
        public Tables ResourceTables => new OrganizerItemsClass(Organizer("ResourceTables", "Entry", "Summary", "Usage", "Cost", "Work"));
        public Filters TaskFilters => new OrganizerItemsClass(Organizer("TaskFilters", "All Tasks", "Active Tasks", "Completed Tasks", "Critical", "Milestones", "Summary Tasks"));
        public Filters ResourceFilters => new OrganizerItemsClass(Organizer("ResourceFilters", "All Resources", "Resources - Work", "Resources - Material"));
        public TaskGroups TaskGroups => new OrganizerItemsClass(Organizer("TaskGroups", "No Group", "Critical", "Duration", "Milestones", "Priority"));
        public ResourceGroups ResourceGroups => new OrganizerItemsClass(Organizer("ResourceGroups", "No Group", "Resource Type", "Standard Rate"));
        public bool DisplayProjectSummaryTask { get; set; }
        public string Subject { get => DocProperty("Subject"); set => SetDocProperty("Subject", value); }
        public string Author { get => DocProperty("Author"); set => SetDocProperty("Author", value); }
        public string Manager { get => DocProperty("Manager"); set => SetDocProperty("Manager", value); }
        public string Company { get => DocProperty("Company"); set => SetDocProperty("Company", value); }
        public string Keywords { get => DocProperty("Keywords"); set => SetDocProperty("Keywords", value); }
        public string Comments { get => DocProperty("Comments"); set => SetDocProperty("Comments", value); }

        string DocProperty(string name) => ((IEnumerable)BuiltinDocumentProperties).Cast<DocumentProperty>().FirstOrDefault(p => p.Name == name)?.Value as string ?? "";
        void SetDocProperty(string name, string value)
        {
            var p = ((IEnumerable)BuiltinDocumentProperties).Cast<DocumentProperty>().FirstOrDefault(x => x.Name == name);
            if (p != null) p.Value = value;
            else ((DocumentPropertyCollection)BuiltinDocumentProperties).Add(name, false, MsoDocProperties.msoPropertyTypeString, value);
        }
    }

    public partial class ApplicationClass
    {
        static List<TaskClass> clipboard = new List<TaskClass>();

        internal static void RemoveTable(TableClass t) => tables.Remove(t);

        /// <summary>The tasks the view shows: summaries unless hidden, passing every auto filter set.</summary>
        internal IEnumerable<TaskClass> VisibleTasks() => (active?.TaskList ?? new List<TaskClass>()).Where(t =>
            !(t.Summary is true && State.TryGetValue("SummaryTasksShow", out var s) && s is false) &&
            State.Where(kv => kv.Key.StartsWith("AutoFilter:")).All(kv => PassesAutoFilter(t, kv.Key.Substring(11), (object[])kv.Value)));

        bool PassesAutoFilter(TaskClass t, string field, object[] filter)
        {
            var text = t.GetField(FieldNameToFieldConstant(field, PjFieldType.pjTask));
            if ((PjAutoFilterType)filter[0] == PjAutoFilterType.pjAutoFilterFlagYes) return text == "Yes";
            if ((PjAutoFilterType)filter[0] == PjAutoFilterType.pjAutoFilterIn) return Convert.ToString(filter[2]).Split('\t').Contains(text);
            if ((PjAutoFilterType)filter[0] != PjAutoFilterType.pjAutoFilterCustom) return true;
            var test = Convert.ToString(filter[1]).ToLowerInvariant();
            var criteria = Convert.ToString(filter[2]);
            var cmp = double.TryParse(text.TrimEnd('%'), out var a) && double.TryParse(criteria.TrimEnd('%'), out var b) ? a.CompareTo(b) : string.Compare(text, criteria, StringComparison.OrdinalIgnoreCase);
            if (test.Contains("contain")) return text.IndexOf(criteria, StringComparison.OrdinalIgnoreCase) >= 0 != test.Contains("not");
            if (test.Contains("less")) return test.Contains("equal") ? cmp <= 0 : cmp < 0;
            if (test.Contains("greater")) return test.Contains("equal") ? cmp >= 0 : cmp > 0;
            return (cmp == 0) != test.Contains("not");
        }

        /// <summary>The first selected task (the stand-in has no cell cursor).</summary>
        public Cell ActiveCell => new CellClass { Task = selection.Tasks.FirstOrDefault(), Text = selection.Tasks.FirstOrDefault()?.Name };

        /// <summary>
        /// Keeps references to the selected tasks in a static list shared by every instance, not on
        /// the system clipboard as MS Project does. A later paste therefore copies their fields as
        /// they are at paste time.
        /// </summary>
        public bool EditCopy() { clipboard = selection.Tasks.ToList(); return true; }

        /// <summary>Adds copies (name and fields) of the copied tasks after the selected task, or at the end.</summary>
        public bool EditPaste()
        {
            if (active == null || clipboard.Count == 0) return false;
            int? before = selection.Tasks.Count == 0 ? (int?)null : selection.Tasks[0].ID + 1;
            foreach (var source in clipboard)
            {
                var copy = active.AddTask(source.Name, before);
                foreach (var kv in source.Values.Where(kv => kv.Key != "UniqueID" && kv.Key != "ID" && kv.Key != "Name"))
                    copy.Values[kv.Key] = kv.Value;
                if (before != null) before++;
            }
            return true;
        }

        /// <summary>Clears the baseline fields (Baseline... values) of every task, or of the selected tasks.</summary>
        public bool BaselineClear(object All = null, object From = null)
        {
            if (active == null) return false;
            var prefix = From is PjSaveBaselineTo to && to != PjSaveBaselineTo.pjIntoBaseline ? to.ToString().Replace("pjInto", "") : "Baseline";
            var tasks = All is true || selection.Tasks.Count == 0 ? active.TaskList : selection.Tasks;
            foreach (var t in tasks)
                foreach (var k in t.Values.Keys.Where(k => k.StartsWith(prefix) && (prefix != "Baseline" || !char.IsDigit(k[prefix.Length]))).ToList())
                    t.Values.Remove(k);
            return true;
        }

        /// <summary>Inserts each project file (tab or comma separated, or a list) as a subproject task of the active project.</summary>
        public bool ConsolidateProjects(object Filenames, object NewWindow = null, object AttachToSources = null, object HideSubtasks = null, object HideReadOnly = null, object PoolOpen = null)
        {
            // NewWindow, AttachToSources, HideSubtasks, HideReadOnly and PoolOpen are ignored, so
            // the files always go into the active project. By default, MS Project puts them into a
            // new project window.
            if (active == null) return false;
            var files = Filenames is IEnumerable<string> list ? list : Convert.ToString(Filenames).Split(new[] { '\t', ',' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (var f in files.Select(x => x.Trim()))
            {
                if (Open(f, false) == null) return false;
                active.AddTask(System.IO.Path.GetFileNameWithoutExtension(f), null).Subproject = f;
            }
            return true;
        }

        /// <summary>The formula kept for a custom field ("" when it has none).</summary>
        public string CustomFieldGetFormula(PjCustomField FieldID) => State.TryGetValue("Formula:" + FieldID, out var f) ? (string)f : "";

        /// <summary>Writes a resource field of the selected resources, or of the resource of that ID.</summary>
        public bool SetResourceFieldByID(object Field, object Value, object AllSelectedResources = null, object Create = null, object ResourceID = null, object ProjectName = null)
        {
            // Create, ProjectName and AllSelectedResources are ignored. The active project is
            // always the one written, and without an int ResourceID every selected resource is
            // written.
            if (active == null) return false;
            var field = Field is PjField f ? f : FieldNameToFieldConstant(Convert.ToString(Field), PjFieldType.pjResource);
            var targets = ResourceID is int id ? active.ResourceList.Where(r => r.ID == id) : selection.Resources.Cast<ResourceClass>();
            foreach (var r in targets) r.SetField(field, Convert.ToString(Value));
            return true;
        }

        /// <summary>
        /// FindInSummaries is ignored here. In MS Project it decides whether summary tasks are
        /// searched.
        /// </summary>
        public bool FindEx(object Field, object Test, object Value, object Next, object MatchCase, object FieldID, object TestID, object FindInSummaries) => FindEx(Field, Test, Value, Next, MatchCase, FieldID, TestID);

        /// <summary>Selects Height task rows from Row and the cells of the field named Column (added to the selected fields with Extend).</summary>
        public bool SelectTaskField(object Row, object Column, object RowRelative = null, object Width = null, object Height = null, object Extend = null)
        {
            // Width is ignored, so only one column is ever added. In MS Project it widens the
            // selection over further columns.
            SelectRow(Row, RowRelative ?? true, Height, Extend, null);
            if (!(Extend is true)) selection.FieldIDs.Clear();
            selection.FieldIDs.Add(((int)FieldNameToFieldConstant(Convert.ToString(Column), PjFieldType.pjTask)).ToString());
            return true;
        }
    }
}

namespace Microsoft.Office.Interop.MSProject
{
    public partial interface Selection { List FieldIDList { get; } }
}
