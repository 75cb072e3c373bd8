// Stands in for the MS Project application (ProgId MSProject.Application): one running instance whose
// open projects, active window, selection, views, filters and the macros it was asked to run are kept
// as state. Every ApplicationClass (new, CreateObject or GetObject) answers from that same state.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.MSProject
{
    [ComVisible(true)]
    [ProgId("MSProject.Application")]
    public partial class ApplicationClass : Application
    {
        static ApplicationClass current;
        static readonly List<ProjectClass> projects = new List<ProjectClass>();
        static ProjectClass active;
        static readonly WindowClass window = new WindowClass();
        static readonly SelectionClass selection = new SelectionClass();
        internal static readonly List<ViewClass> ViewList = new List<ViewClass>
        {
            new ViewClass { Name = "Gantt Chart", Screen = PjViewScreen.pjGantt, Type = PjItemType.pjTaskItem },
            new ViewClass { Name = "Tracking Gantt", Screen = PjViewScreen.pjGantt, Type = PjItemType.pjTaskItem },
            new ViewClass { Name = "Task Sheet", Screen = PjViewScreen.pjTaskSheet, Type = PjItemType.pjTaskItem },
            new ViewClass { Name = "Task Usage", Screen = PjViewScreen.pjTaskUsage, Type = PjItemType.pjTaskItem },
            new ViewClass { Name = "Network Diagram", Screen = PjViewScreen.pjNetworkDiagram, Type = PjItemType.pjTaskItem },
            new ViewClass { Name = "Resource Sheet", Screen = PjViewScreen.pjResourceSheet, Type = PjItemType.pjResourceItem },
        };
        static readonly List<TableClass> tables = new[] { "Entry", "Schedule", "Tracking", "Summary" }.Select(n => new TableClass { Name = n }).ToList();

        /// <summary>Names of the macros the add-ins asked to run, in order.</summary>
        public static readonly List<string> MacrosRun = new List<string>();
        /// <summary>Other requests kept as state (view, filter, auto filters, sort, options, organizer, undo labels...).</summary>
        public static readonly Dictionary<string, object> State = new Dictionary<string, object> { ["View"] = "Gantt Chart", ["Filter"] = "All Tasks" };
        public static string CurrentFilter => (string)State["Filter"];

        public ApplicationClass() { if (current == null) current = this; }
        public static ApplicationClass Current => current ?? new ApplicationClass();
        internal static ProjectClass Active => active;
        internal static ViewClass CurrentView() => ViewList.FirstOrDefault(v => v.Name == (string)State["View"]) ?? ViewList[0];

        /// <summary>The open project of that path, else the project read from that Microsoft Project XML file, or for an
        /// enterprise project (&lt;&gt;\Name) from its server (null if none).</summary>
        public static ProjectClass Open(string path, bool activate)
        {
            if (string.IsNullOrEmpty(path)) return null;
            var enterprise = path.StartsWith("<>\\");
            var p = projects.FirstOrDefault(x => string.Equals(x.FullName, enterprise ? path : Path.GetFullPath(path), StringComparison.OrdinalIgnoreCase) || string.Equals(x.Name, path, StringComparison.OrdinalIgnoreCase));
            if (p == null && enterprise) { if ((p = Published(path)) != null) projects.Add(p); }
            else if (p == null && File.Exists(path)) projects.Add(p = Mspdi.Read(path));
            if (p != null && activate) Activate(p);
            return p;
        }

        /// <summary>A published project of the active profile's Project Server, read where the Project Server client stand-in reads
        /// the published projects (a folder, a file: URL or a server on this machine), as the Microsoft Project XML file Projects/Name.xml.</summary>
        static ProjectClass Published(string path)
        {
            var server = Current.Profiles.ActiveProfile.Server;
            if (string.IsNullOrEmpty(server)) return null;
            var name = path.Substring(3);
            var file = server.StartsWith("http", StringComparison.OrdinalIgnoreCase) ? server.TrimEnd('/') + "/_api/ProjectServer/Projects/" + Uri.EscapeDataString(name) + ".xml"
                : Path.Combine(server.StartsWith("file:", StringComparison.OrdinalIgnoreCase) ? new Uri(server).LocalPath : server, "Projects", name + ".xml");
            if (!file.StartsWith("http", StringComparison.OrdinalIgnoreCase) && !File.Exists(file)) return null;
            var p = Mspdi.Read(file);
            p.FullName = path; p.Name = name;
            return p;
        }

        static void Activate(ProjectClass p)
        {
            active = p;
            window.Caption = p?.Name;
            selection.Tasks.Clear();
            if (p != null) windowActivate?.Invoke(window);
        }

        public Application Application { get => this; set { } }
        public string Name { get => "Microsoft Project"; set { } }
        /// <summary>
        /// A fixed value; MS Project reports the version that is actually installed.
        /// </summary>
        public string Version { get => "16.0"; set { } }
        public string UserName { get; set; } = Environment.UserName;
        public Projects Projects { get => new ProjectsClass(projects.Cast<Project>()); set { } }
        public Project ActiveProject { get => active; set => Activate((ProjectClass)value); }
        public Window ActiveWindow { get => active == null ? null : window; set { } }
        public Selection ActiveSelection { get => selection; set { } }
        public Profiles Profiles { get; set; } = new ProfilesClass(new ProfileClass { Name = "Computer", ConnectionState = PjConnectionState.pjProfileOffline, Type = PjProfileType.pjServerProfile });
        public Views GlobalViews { get => new ViewsClass(ViewList.Cast<View>()); set { } }
        public Tables GlobalTaskTables { get => new TablesClass(tables.Cast<Table>()); set { } }
        public bool DisplayAlerts { get; set; } = true;
        public bool ScreenUpdating { get; set; } = true;
        public PjCalculation Calculation { get; set; } = PjCalculation.pjAutomatic;
        public PjDateFormat DefaultDateFormat { get; set; } = PjDateFormat.pjDateDefault;
        public PjWeekday StartWeekOn { get; set; } = PjWeekday.pjSunday;
        public object StatusBar { get; set; } = false;
        public string Caption { get; set; } = "Microsoft Project";
        /// <summary>Progress through the date (as pj0to100Percent): 100% when finished by then, else the share of working time done.</summary>
        public bool UpdateProject(object All, object UpdateDate, object Action)
        {
            if (active == null) return false;
            var date = Convert.ToDateTime(UpdateDate ?? active.CurrentDate);
            foreach (var t in (All is true ? active.TaskList : selection.Tasks).Where(t => !Convert.ToBoolean(t.Summary)))
            {
                DateTime s = Convert.ToDateTime(t.Start), f = Convert.ToDateTime(t.Finish);
                t.PercentComplete = date <= s ? 0 : date >= f ? 100 : 100 * (int)DateDifference(s, date, null) / Math.Max(1, (int)DateDifference(s, f, null));
            }
            return true;
        }

        static _EProjectApp2_WindowActivateEventHandler windowActivate;
        event _EProjectApp2_WindowActivateEventHandler _EProjectApp2_Event.WindowActivate { add => windowActivate += value; remove => windowActivate -= value; }

        public bool FileOpen(object Name, object ReadOnly, object Merge, object TaskInformation, object Table, object Sheet, object NoAuto, object UserID, object DatabasePassWord, object FormatID, object Map, PjPoolOpen openPool, object Password, object WriteResPassword, object IgnoreReadOnlyRecommended, object XMLName)
            => Open(Name as string, true) != null;
        public bool FileOpenEx(object Name, object ReadOnly, object Merge, object TaskInformation, object Table, object Sheet, object NoAuto, object UserID, object DatabasePassWord, object FormatID, object Map, PjPoolOpen openPool, object Password, object WriteResPassword, object IgnoreReadOnlyRecommended, object XMLName, object DoNotLoadFromEnterprise)
            => Open(Name as string, true) != null;
        public bool FileSave() { if (active == null) return false; Mspdi.Write(active, active.FullName); return true; }
        public bool FileSaveAs(object Name, PjFileFormat Format, object Backup, object ReadOnly, object TaskInformation, object Filtered, object Table, object UserID, object DatabasePassWord, object FormatID, object Map, object Password, object WriteResPassword, object ClearBaseline, object ClearActuals, object ClearResourceRates, object ClearFixedCosts, object XMLName, object ClearConfirmed)
        {
            if (active == null) return false;
            // Every argument but Name and Format is dropped, whereas MS Project applies options
            // such as Backup, ReadOnly or the Clear flags.
            active.SaveAs(Name, Format, null, null, null, null, null, null, null, null, null, null, null, null, null);
            window.Caption = active.Name;
            return true;
        }
        /// <summary>
        /// No ProjectBeforeClose is raised here, though MS Project raises it before closing a
        /// project, so handlers can neither see nor cancel the close.
        /// </summary>
        public bool FileCloseEx(PjSaveType Save, object NoAuto, object CheckIn)
        {
            if (active == null) return false;
            if (Save == PjSaveType.pjSave) FileSave();
            projects.Remove(active);
            Activate(projects.LastOrDefault());
            return true;
        }
        /// <summary>Closes every project, saving each first when asked to.</summary>
        public bool Quit(PjSaveType SaveChanges)
        {
            foreach (var p in projects.ToList()) { Activate(p); FileCloseEx(SaveChanges, null, null); }
            return true;
        }
        public bool WindowActivate(object WindowName, object DialogID, object TopPane)
        {
            if (!(WindowName is string n)) return active != null;
            var p = projects.FirstOrDefault(x => new[] { x.Name, x.FullName, Path.GetFileNameWithoutExtension(x.Name) }.Contains(n, StringComparer.OrdinalIgnoreCase));
            if (p == null) throw new COMException("The argument value is not valid: " + n);
            Activate(p);
            return true;
        }
        /// <summary>
        /// Only notes the window as hidden in State; MS Project actually hides the window.
        /// </summary>
        public bool WindowHide(object Name) { State["Hidden:" + (Name ?? active?.Name)] = true; return true; }
        public bool WindowUnhide(object Name) { State.Remove("Hidden:" + Name); return true; }
        /// <summary>
        /// MS Project runs the named macro; this only appends its name to MacrosRun.
        /// </summary>
        public bool Macro(object Name) { MacrosRun.Add(Convert.ToString(Name)); return true; }
        public void OpenUndoTransaction(string Label, object Guid) => State["UndoTransaction"] = Label;
        public void CloseUndoTransaction() => State.Remove("UndoTransaction");
        /// <summary>
        /// Nothing is undone and true is always returned; MS Project reverts the given number of
        /// actions.
        /// </summary>
        public bool Undo(int HowManyUndos) => true;
        /// <summary>
        /// No recalculation happens; MS Project recalculates the schedule of the open projects.
        /// </summary>
        public bool CalculateProject() => true;

        CalendarClass Cal(object c) => c as CalendarClass ?? active?.Cal ?? new ProjectClass(null).Cal;
        public object DateDifference(object StartDate, object FinishDate, object Calendar) => (int)Math.Round(Cal(Calendar).WorkMinutes(Convert.ToDateTime(StartDate), Convert.ToDateTime(FinishDate)));
        public object DateAdd(object StartDate, object Duration, object Calendar) => Cal(Calendar).AddWork(Convert.ToDateTime(StartDate), Minutes(Duration));
        public object DateSubtract(object StartDate, object Duration, object Calendar) => Cal(Calendar).AddWork(Convert.ToDateTime(StartDate), -Minutes(Duration));
        double Minutes(object d) => d is string s ? Field.ParseDuration(s, active?.MinutesPerDay ?? 480) : Convert.ToDouble(d);

        public string FieldConstantToFieldName(PjField Field) => Field.ToString().Replace("pjTask", "").Replace("pjResource", "");
        public PjField FieldNameToFieldConstant(string FieldName, PjFieldType FieldType = PjFieldType.pjTask)
        {
            var alias = active?.Aliases.FirstOrDefault(a => string.Equals(a.Value, FieldName, StringComparison.OrdinalIgnoreCase));
            if (alias?.Value != null) return (PjField)alias.Value.Key;
            var name = (FieldType == PjFieldType.pjResource ? "pjResource" : "pjTask") + FieldName.Replace(" ", "").Replace("%", "Percent");
            return Enum.GetNames(typeof(PjField)).FirstOrDefault(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase)) is string f ? (PjField)Enum.Parse(typeof(PjField), f) : throw new COMException("The field name is not valid: " + FieldName);
        }
        public string CustomFieldGetName(PjCustomField FieldID)
            => Enum.TryParse(FieldID.ToString().Replace("pjCustom", "pj"), out PjField f) && active != null && active.Aliases.TryGetValue((int)f, out var a) ? a : "";

        IEnumerable<TaskClass> Targets(object all, object taskId) => taskId is null || taskId == Type.Missing ? (all is true ? selection.Tasks.ToList() : selection.Tasks.Take(1)) : new[] { active.TaskByID(taskId) };
        public bool SetTaskFieldByID(PjField FieldID, string Value, object AllSelectedTasks, object Create, object TaskID, object ProjectName)
        {
            foreach (var t in Targets(AllSelectedTasks, TaskID)) t.SetField(FieldID, Value);
            return true;
        }

        /// <summary>Selects the next row of the view whose field passes the test: from the row below the selected task (above it,
        /// going up, when Next is false) round to that task again; rows hidden by filters are not searched.</summary>
        public bool FindEx(object Field, object Test, object Value, object Next, object MatchCase, object FieldID, object TestID)
        {
            if (active == null) return false;
            var f = FieldID is PjField id ? id : Field is PjField fc ? fc : FieldNameToFieldConstant(Convert.ToString(Field));
            var test = (Convert.ToString(Test) ?? "equals").ToLowerInvariant();
            var value = Convert.ToString(Value) ?? "";
            var cmp = MatchCase is true ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            var rows = VisibleTasks().ToList();
            if (Next is false) rows.Reverse();
            var start = selection.Tasks.Count == 0 ? 0 : rows.IndexOf(selection.Tasks[0]) + 1;
            var hit = rows.Skip(start).Concat(rows.Take(start)).FirstOrDefault(t =>
            {
                var s = t.GetField(f);
                return test.Contains("contain") ? s.IndexOf(value, cmp) >= 0 == !test.Contains("not") : string.Equals(s, value, cmp) == !test.Contains("not");
            });
            return hit != null && Select(new[] { hit });
        }
        public bool Find(object Field, object Test, object Value, object Next, object MatchCase, object FieldID, object TestID) => FindEx(Field, Test, Value, Next, MatchCase, FieldID, TestID);

        bool Select(IEnumerable<TaskClass> tasks, bool add = false)
        {
            if (!add) selection.Tasks.Clear();
            selection.Tasks.AddRange(tasks.Where(t => t != null && !selection.Tasks.Contains(t)));
            windowSelectionChange?.Invoke(window, selection, PjItemType.pjTaskItem);
            return true;
        }
        int Row => selection.Tasks.Count == 0 ? 0 : active.TaskList.IndexOf(selection.Tasks[0]) + 1;
        public bool SelectAll() => Select(VisibleTasks());
        public bool SelectSheet() => SelectAll();
        public bool SelectBeginning(object Extend) => Select(active.TaskList.Take(1), Extend is true);
        public bool SelectEnd(object Extend) => Select(active.TaskList.Skip(active.TaskList.Count - 1), Extend is true);
        public bool SelectCellUp(object NumCells, object Extend) => SelectRow(-(NumCells is int n ? n : 1), true, 1, Extend, null);
        public bool SelectCellDown(object NumCells, object Extend) => SelectRow(NumCells is int n ? n : 1, true, 1, Extend, null);
        /// <summary>Selects Height rows from Row (an ID, or an offset from the selected row when RowRelative, the default).</summary>
        public bool SelectRow(object Row, object RowRelative, object Height, object Extend, object Add)
        {
            var row = (RowRelative is false ? 0 : this.Row) + (Row is null || Row == Type.Missing ? 0 : Convert.ToInt32(Row));
            return Select(active.TaskList.Skip(Math.Max(row - 1, 0)).Take(Height is int h ? h : 1), Add is true || Extend is true);
        }
        public bool EditDelete() { foreach (var t in selection.Tasks.ToList()) t.Delete(); selection.Tasks.Clear(); return true; }

        bool Keep(string key, object value) { State[key] = value; return true; }
        public bool ViewApply(string Name, object SinglePane = null, object Toggle = null)
        {
            if (!ViewList.Any(v => v.Name == Name)) ViewList.Add(new ViewClass { Name = Name, Screen = PjViewScreen.pjGantt, Type = PjItemType.pjTaskItem });
            return Keep("View", Name);
        }
        public bool ViewApplyEx(object Name, object SinglePane, object Toggle, object ActionBarPane, object ViewType) => ViewApply(Convert.ToString(Name));
        public bool TableApply(string Name) { if (active != null) active.CurrentTable = Name; return true; }
        public bool GroupApply(string Name) { if (active != null) active.CurrentGroup = Name; return true; }
        public bool GroupClear() => GroupApply("No Group");
        public bool FilterApply(string Name, object Highlight, object Value1, object Value2) => Keep("Filter", Name);
        public bool FilterClear() { State.Keys.Where(k => k.StartsWith("AutoFilter:")).ToList().ForEach(k => State.Remove(k)); return Keep("Filter", "All Tasks"); }
        public bool SetAutoFilter(object FieldName, PjAutoFilterType FilterType, object Test1, object Criteria1, object Operation, object Test2, object Criteria2)
        {
            if (FilterType == PjAutoFilterType.pjAutoFilterClear) return State.Remove("AutoFilter:" + FieldName) || true;
            return Keep("AutoFilter:" + FieldName, new[] { FilterType, Test1, Criteria1, Operation, Test2, Criteria2 });
        }
        public bool SummaryTasksShow(object Show) => Keep("SummaryTasksShow", Show is bool b ? b : !(State.TryGetValue("SummaryTasksShow", out var s) && (bool)s));
        public bool OutlineShowAllTasks() => Keep("OutlineShowAllTasks", true);
        public bool Sort(object Key1, object Ascending1, object Key2, object Ascending2, object Key3, object Ascending3, object Renumber, object Outline) => Keep("Sort", new[] { Key1, Ascending1, Key2, Ascending2, Key3, Ascending3, Renumber, Outline });
        /// <summary>
        /// MS Project changes its view options; this only stores the arguments in State under
        /// OptionsViewEx.
        /// </summary>
        public bool OptionsViewEx(object DefaultView, object DateFormat, object ProjectSummary, object DisplayStatusBar, object DisplayEntryBar, object DisplayScrollBars, object CurrencySymbol, object SymbolPlacement, object CurrencyDigits, object ProjectCurrency, object DisplayOutlineNumber, object DisplayOutlineSymbols, object DisplayNameIndent, object DisplaySummaryTasks, object DisplayOLEIndicator, object DisplayExternalSuccessors, object DisplayExternalPredecessors, object CrossProjectLinksInfo, object AcceptNewExternalData, object DisplayWindowsInTaskbar, object DisplayScreentips, object CalendarType, object Use3DLook)
            => Keep("OptionsViewEx", new[] { DefaultView, DateFormat, ProjectSummary, DisplayStatusBar, DisplayEntryBar, DisplayScrollBars, CurrencySymbol, SymbolPlacement, CurrencyDigits, ProjectCurrency, DisplayOutlineNumber, DisplayOutlineSymbols, DisplayNameIndent, DisplaySummaryTasks, DisplayOLEIndicator, DisplayExternalSuccessors, DisplayExternalPredecessors, CrossProjectLinksInfo, AcceptNewExternalData, DisplayWindowsInTaskbar, DisplayScreentips, CalendarType, Use3DLook });
        /// <summary>
        /// MS Project copies or deletes the item between files; these two only store their
        /// arguments in State.
        /// </summary>
        public bool OrganizerMoveItem(object Type, object FileName, object ToFileName, object Name, object Tasks) => Keep("OrganizerMoveItem", new[] { Type, FileName, ToFileName, Name, Tasks });
        public bool OrganizerDeleteItem(object Type, object FileName, object Name, object Tasks) => Keep("OrganizerDeleteItem", new[] { Type, FileName, Name, Tasks });

        public bool BaseCalendarCreate(object Name, object FromName)
        {
            var c = CalendarClass.Standard(active, Convert.ToString(Name));
            if (active.CalendarList.FirstOrDefault(x => x.Name == Convert.ToString(FromName)) is CalendarClass from)
                for (var i = 0; i < 7; i++) from.Days[i].CopyTo(c.Days[i]);
            active.CalendarList.Add(c);
            return true;
        }

        /// <summary>Copies Start/Finish (and for baselines Duration, Work, Cost) of all or the selected tasks from the current
        /// schedule or a baseline into a baseline or a Start/Finish field pair.</summary>
        public bool BaselineSave(object All, object Copy, object Into, object RollupToSummaryTasks, object RollupFromSubtasks, object SetDate)
        {
            string Src(object o) => o is PjSaveBaselineFrom f && f != PjSaveBaselineFrom.pjCopyCurrent ? f.ToString().Replace("pjCopy", "").Replace("Start_Finish", "") : "";
            string Dst(object o) => o is PjSaveBaselineTo t ? t.ToString().Replace("pjInto", "").Replace("Start_Finish", "") : "Baseline";
            var from = Src(Copy); var to = Dst(Into);
            var fromBaseline = from.StartsWith("Baseline"); var toBaseline = to.StartsWith("Baseline");
            foreach (var t in All is false ? selection.Tasks : active.TaskList)
                foreach (var f in toBaseline && (fromBaseline || from == "") ? new[] { "Start", "Finish", "Duration", "Work", "Cost" } : new[] { "Start", "Finish" })
                {
                    var src = from == "" ? f : fromBaseline ? from + f : f + from;
                    t.Values[toBaseline ? to + f : f + to] = t.Values.TryGetValue(src, out var v) ? v : null;
                }
            if (toBaseline && SetDate is true) active.Summary.Values[to + "SavedDate"] = DateTime.Now;
            return true;
        }
    }
}
