/*
 * Holds the run switches, task exclusions and export choices for a fourteen-point schedule audit,
 * and stores them in two places. Per-project values go to custom properties on the active
 * Microsoft Project file, each keyed with a fixed prefix; machine-level values (dock position,
 * extra audits selected, export layout) go under a registry path. The injected constructor builds
 * the catalogue of optional audits, registers defaults, reads stored values and only then attaches
 * a PropertyChanged handler. From then on a handful of settings are written back the moment they
 * change, while the rest wait for Save. SaveAs and Clone both go through Newtonsoft JSON, and a
 * clone rebinds its selected audits by name to its own catalogue.
 */
using Exception = System.Exception;
using MSProjectUtilities;
using MSProjectUtilities.ProjectServer;
using Newtonsoft.Json;
using Prism.Ioc;
using CyraVik.Common;
using CyraVik.Common.Events;
using CyraVik.Common.FileServices;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;
using TalteRo.ScheduleHealth.DCMA.FourteenPoint;
using TalteRo.ScheduleHealth.General;
using TalteRo.ScheduleHealth.Integrity;
using TalteRo.Settings;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.ScheduleHealth.DCMA {
	/// <summary>
	/// Settings object with two construction routes. The parameterless one only resolves the
	/// registry path and builds the audit catalogue, and JSON deserialization in DeepClone goes
	/// through it. The injected one also loads stored values and hooks events.
	/// </summary>
	public class FourteenPointSettings : DCMAAuditorSettingsBase, IFourteenPointSettings, ISavableSettings, IResettable, IDCMAAuditSettings, IScheduleHealthSettings, ITaskPaneSettings, IHasEvents, IDisposable, ICloneable {
        /// <summary>
        /// Catalogue of optional audits. SetupPossibleAudits replaces it with a
        /// List&lt;IScheduleAudit&gt;, and both GetRegistryLevelSettings and DeepClone cast it back
        /// to that exact type, so it must stay a List.
        /// </summary>
        private IList possibleAdditionalAudits = new ObservableCollection<IScheduleAudit>();
        /// <summary>
        /// Subset of the catalogue chosen by the user; it is kept in the registry as a comma-joined
        /// list of audit names, not per project.
        /// </summary>
        private IList additionalAuditsSelected = new ObservableCollection<IScheduleAudit>();
        /// <summary>
        /// Starts empty; the per-project copy is stored as a JSON array of PjField values.
        /// </summary>
        private PjField[] taskFieldsForExcelExport = new PjField[]{};

        /// <summary>
        /// Registry key below the application's base path that holds machine-level values; both
        /// constructors set it the same way.
        /// </summary>
        private string regPath;
        private string name;

        private TaskPaneDockPosition _startupDockPosition;
        private bool runMissingLinksAudit;
        private bool runNegativeLagAudit;
        private bool runPositiveLagAudit;
        private bool runSFDependenciesAudit;
        private bool runSSorFFDependenciesAudit;
        private bool runFSDependenciesAudit;
        private bool runHardConstraintsAudit;
        private bool runHighTotalFloatAudit;
        private bool runNegativeFloatAudit;
        private bool runHighBaselineDurationAudit;
        private bool runInvalidDatesAudit;
        private bool runNoWorkOrCostAudit;
        private bool runLateToBaselineFinishAudit;
        private bool runCriticalPathTest;
        private bool runCriticalPathLengthIndex;
        private bool runBaselineExecutionIndex;
        private bool excludeMilestones;
        private bool excludeLOEs;
        private bool excludePlanningPackages;
        private bool excludeSVTs;
        private bool excludeScheduleMargins;
        private int highBaselineDurationMinutesDefinition;
        private ExportLayout _selectedExportLayout;

        private MSPBaseline _selectedBaseline;
        /// <summary>
        /// Put in front of every custom property name this class writes to the project, giving keys
        /// such as SSI14Point_RunFor.
        /// </summary>
        private string settingsPrefix;

		public string Name {
			get => name;
			set => SetProperty(ref name, value);
		}

        /// <summary>
        /// Excluded from JSON because it lives only in the registry, where the change handler
        /// writes it as soon as it is set.
        /// </summary>
        [JsonIgnore]
        public TaskPaneDockPosition StartupDockPosition {
            get => _startupDockPosition;
            set => SetProperty(ref _startupDockPosition, value);
        }

        [JsonIgnore]
        public bool EventsHookedUp { get; private set; }

        public bool RunMissingLinksAudit {
            get => runMissingLinksAudit;
            set => SetProperty(ref runMissingLinksAudit, value);
        }

        public bool RunNegativeLagAudit {
            get => runNegativeLagAudit;
            set => SetProperty(ref runNegativeLagAudit, value);
        }

        public bool RunPositiveLagAudit {
            get => runPositiveLagAudit;
            set => SetProperty(ref runPositiveLagAudit, value);
        }

        public bool RunSFDependenciesAudit {
            get => runSFDependenciesAudit;
            set => SetProperty(ref runSFDependenciesAudit, value);
        }

        public bool RunSSorFFDependenciesAudit {
            get => runSSorFFDependenciesAudit;
            set => SetProperty(ref runSSorFFDependenciesAudit, value);
        }

        public bool RunFSDependenciesAudit {
            get => runFSDependenciesAudit;
            set => SetProperty(ref runFSDependenciesAudit, value);
        }

        public bool RunHardConstraintsAudit {
            get => runHardConstraintsAudit;
            set => SetProperty(ref runHardConstraintsAudit, value);
        }

        public bool RunHighTotalFloatAudit {
            get => runHighTotalFloatAudit;
            set => SetProperty(ref runHighTotalFloatAudit, value);
        }

        public bool RunNegativeFloatAudit {
            get => runNegativeFloatAudit;
            set => SetProperty(ref runNegativeFloatAudit, value);
        }

        public bool RunHighBaselineDurationAudit {
            get => runHighBaselineDurationAudit;
            set => SetProperty(ref runHighBaselineDurationAudit, value);
        }

        public bool RunInvalidDatesAudit {
            get => runInvalidDatesAudit;
            set => SetProperty(ref runInvalidDatesAudit, value);
        }

        public bool RunNoWorkOrCostAudit {
            get => runNoWorkOrCostAudit;
            set => SetProperty(ref runNoWorkOrCostAudit, value);
        }

        public bool RunLateToBaselineFinishAudit {
            get => runLateToBaselineFinishAudit;
            set => SetProperty(ref runLateToBaselineFinishAudit, value);
        }

        public bool RunCriticalPathTest {
            get => runCriticalPathTest;
            set => SetProperty(ref runCriticalPathTest, value);
        }

        public bool RunCriticalPathLengthIndex {
            get => runCriticalPathLengthIndex;
            set => SetProperty(ref runCriticalPathLengthIndex, value);
        }

        public bool RunBaselineExecutionIndex {
            get => runBaselineExecutionIndex;
            set => SetProperty(ref runBaselineExecutionIndex, value);
        }

        public bool ExcludeMilestones {
            get => excludeMilestones;
            set => SetProperty(ref excludeMilestones, value);
        }

        public bool ExcludeLOEs {
            get => excludeLOEs;
            set => SetProperty(ref excludeLOEs, value);
        }

        public bool ExcludePlanningPackages {
            get => excludePlanningPackages;
            set => SetProperty(ref excludePlanningPackages, value);
        }

        public bool ExcludeSVTs {
            get => excludeSVTs;
            set => SetProperty(ref excludeSVTs, value);
        }

        public bool ExcludeScheduleMargins {
            get => excludeScheduleMargins;
            set => SetProperty(ref excludeScheduleMargins, value);
        }

        /// <summary>
        /// Threshold in minutes; each default for it is 44 hours converted through the active
        /// project.
        /// </summary>
        public int HighBaselineDurationMinutesDefinition {
            get => highBaselineDurationMinutesDefinition;
            set => SetProperty(ref highBaselineDurationMinutesDefinition, value);
        }

        /// <summary>
        /// Excluded from JSON so a deserialized copy keeps the catalogue its own constructor built
        /// rather than serialized audit objects.
        /// </summary>
        [JsonIgnore]
        public IList PossibleAdditionalAudits {
            get => possibleAdditionalAudits;
            set => SetProperty(ref possibleAdditionalAudits, value);
        }

        /// <summary>
        /// Serialized, but DeepClone replaces the deserialized entries with the copy's catalogue
        /// instances.
        /// </summary>
        public IList AdditionalAuditsSelected {
            get => additionalAuditsSelected;
            set => SetProperty(ref additionalAuditsSelected, value);
        }

        public PjField[] TaskFieldsForExcelExport {
            get => taskFieldsForExcelExport;
            set => SetProperty(ref taskFieldsForExcelExport, value);
        }

        public ExportLayout SelectedExportLayout {
            get => _selectedExportLayout;
            set => SetProperty(ref _selectedExportLayout, value);
        }

        public MSPBaseline SelectedBaseline {
            get => _selectedBaseline;
            set => SetProperty(ref _selectedBaseline, value);
        }

        /// <summary>
        /// Plain property with no change notification; it is included when SaveAs and Clone
        /// serialize the object.
        /// </summary>
        public string DirectoryLocation { get; set; }

        public event EventHandler AfterReset;

        /// <summary>
        /// Newtonsoft uses this route when deserializing. It resolves the application from the
        /// Prism container itself, and it neither reads stored values nor hooks events, so a caller
        /// using it must call HookupEvents, as DeepClone does.
        /// </summary>
        public FourteenPointSettings() {
            var ssiApp = ContainerLocator.Container.Resolve<IAldeTix>();
            regPath = $@"{ssiApp.BaseRegistryPath}\Default Settings\Default 14 Point Settings";
            settingsPrefix = "SSI14Point_";
            SetupPossibleAudits();
        }

        /// <summary>
        /// SetupPossibleAudits must precede GetSettings, because loading looks selected audits up
        /// by name in the catalogue. Hooking events comes last: if it came first, each value
        /// assigned during GetSettings would fire the change handler and be written straight back
        /// to the project or registry.
        /// </summary>
        public FourteenPointSettings(IAldeTix ssiApp, IMSPApp mspApp, IProjectServerHelper projectServerHelper) : base(mspApp, projectServerHelper) {
            possibleAdditionalAudits = new ObservableCollection<IScheduleAudit>();
            additionalAuditsSelected = new ObservableCollection<IScheduleAudit>();
            taskFieldsForExcelExport = new PjField[0];

            regPath = $@"{ssiApp.BaseRegistryPath}\Default Settings\Default 14 Point Settings";
            settingsPrefix = "SSI14Point_";
            SetupPossibleAudits();
            SetupSettings();
            GetSettings();
            HookupEvents();
        }

        /// <summary>
        /// Writes a few settings through as soon as they change. The dock position goes to the
        /// registry as an int; the inactive-task, exclusion-flag and run-for settings and the five
        /// exclusion switches go to the active project. Every other setting waits for Save, and
        /// each string here must match a property name exactly because it is compared with
        /// e.PropertyName.
        /// </summary>
        private void FourteenPointSettings_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (e.PropertyName == "StartupDockPosition") {
                RegistryHelper.SaveRegistryKeyValue(regPath, "StartupDockPosition", (int)StartupDockPosition);
            }
            if (e.PropertyName == "ExcludeInactiveTasks") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}ExcludeInactiveTasks", ExcludeInactiveTasks);
            }
            if (e.PropertyName == "ObserveExclusionFlag") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}ObserveExclusionFlag", ObserveExclusionFlag);
            }
            if (e.PropertyName == "RunFor") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}RunFor", (int)RunFor);
            }
            if (e.PropertyName == "ExcludeMilestones") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}ExcludeMilestones", ExcludeMilestones);
            }
            if (e.PropertyName == "ExcludeLOEs") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}ExcludeLOEs", ExcludeLOEs);
            }
            if (e.PropertyName == "ExcludePlanningPackages") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}ExcludePlanningPackages", ExcludePlanningPackages);
            }
            if (e.PropertyName == "ExcludeSVTs") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}ExcludeSVTs", ExcludeSVTs);
            }
            if (e.PropertyName == "ExcludeScheduleMargins") {
                var project = prjApp.Application.ActiveProject;
                project.SetCustomProperty($"{settingsPrefix}ExcludeScheduleMargins", ExcludeScheduleMargins);
            }
        }

        /// <summary>
        /// Registry keys are created first and per-project custom properties second, so that
        /// GetSettings finds either a stored value or the registered default.
        /// </summary>
        protected override void SetupSettings() {
            SetupRegistryLevelSettings();
            SetupProjectLevelSettings();
		}

        /// <summary>
        /// Creates the key path and three values with their defaults; an empty audit string stands
        /// for no extra audits selected.
        /// </summary>
        private void SetupRegistryLevelSettings() {
            RegistryHelper.CreateRegistryPath(regPath);
            RegistryHelper.CreateRegistryKey(regPath, "StartupDockPosition", TaskPaneDockPosition.Right);
            RegistryHelper.CreateRegistryKey(regPath, "AdditionalAuditsSelected", string.Empty);
            RegistryHelper.CreateRegistryKey(regPath, "SelectedExportLayout", ExportLayout.Vertical);
        }

        /// <summary>
        /// Registers each per-project custom property with its default value; nothing is registered
        /// when no project is open.
        /// </summary>
        private void SetupProjectLevelSettings() {
            var project = prjApp.Application.ActiveProject;
            if(project != null) {
                project.AddCustomProperty($"{settingsPrefix}RunMissingLinksAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunNegativeLagAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunPositiveLagAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunSFDependenciesAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunSSorFFDependenciesAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunFSDependenciesAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunHardConstraintsAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunHighTotalFloatAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunNegativeFloatAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunHighBaselineDurationAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunInvalidDatesAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunNoWorkOrCostAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunLateToBaselineFinishAudit", true);
                project.AddCustomProperty($"{settingsPrefix}RunCriticalPathTest", true);
                project.AddCustomProperty($"{settingsPrefix}RunCriticalPathLengthIndex", true);
                project.AddCustomProperty($"{settingsPrefix}RunBaselineExecutionIndex", true);
                // These four defaults come from GetOriginalSetting. The two Include values are
                // negated to become Exclude values, so with the fallback false the project gets
                // ExcludeInactiveTasks true and ExcludeMilestones true.
                project.AddCustomProperty($"{settingsPrefix}ExcludeInactiveTasks", !GetOriginalSetting(OriginalBRASATECAuditRegistrySetting.IncludeInactiveTasks, false));
                project.AddCustomProperty($"{settingsPrefix}ObserveExclusionFlag", GetOriginalSetting(OriginalBRASATECAuditRegistrySetting.ObserveExclusionFlag, false));
                project.AddCustomProperty($"{settingsPrefix}RunFor", GetOriginalSetting(OriginalBRASATECAuditRegistrySetting.RunFor, OperationOption.AllTasks));
                project.AddCustomProperty($"{settingsPrefix}ExcludeMilestones", !GetOriginalSetting(OriginalBRASATECAuditRegistrySetting.IncludeMilestones, false));

                project.AddCustomProperty($"{settingsPrefix}ExcludeLOEs", false);
                project.AddCustomProperty($"{settingsPrefix}ExcludePlanningPackages", false);
                project.AddCustomProperty($"{settingsPrefix}ExcludeSVTs", false);
                project.AddCustomProperty($"{settingsPrefix}ExcludeScheduleMargins", false);
                // The export field list is stored as JSON text, which for the initial empty array
                // is [].
                project.AddCustomProperty($"{settingsPrefix}TaskFieldsForExcelExport", JsonConvert.SerializeObject(TaskFieldsForExcelExport));

                /* GET HIGH BASELINE DURATION DEFAULT */
                int highBaseLineDefaultMinutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(44d, MSPDurationType.Hours, project, false);
                // Default threshold is 44 hours in minutes through the project's duration
                // conversion, for example 44 × 60 = 2640 when an hour counts as 60 minutes.
                project.AddCustomProperty($"{settingsPrefix}HighBaselineDurationMinutesDefinition", highBaseLineDefaultMinutes);

                project.AddCustomProperty($"{settingsPrefix}SelectedBaseline", MSPBaseline.Baseline);
            }
        }

        /// <summary>
        /// Builds a fixed catalogue of five optional audits: three built-in ones, one user-defined
        /// audit on summary rows and a built-in out-of-sequence audit. The result is assigned as a
        /// plain List, which the later casts depend on.
        /// </summary>
        private void SetupPossibleAudits() {
            var list = new List<IScheduleAudit>();
            list.Add(ScheduleHealthFactory.CreateBRASATECBuiltInAudit(BRASATECBuiltInAuditType.DanglingStart));
            list.Add(ScheduleHealthFactory.CreateBRASATECBuiltInAudit(BRASATECBuiltInAuditType.DanglingFinish));
            list.Add(ScheduleHealthFactory.CreateBRASATECBuiltInAudit(BRASATECBuiltInAuditType.InvalidStatus));

            // Two criteria, both testing IsNotNull, on task predecessors and task successors. The
            // first carries Undefined as its operator and the second is joined with And.
            var criteria = new List<SSIAuditCriteria> {
                new SSIAuditCriteria {
                    Operator = AuditOperator.Undefined,
                    ProjectField = PjField.pjTaskPredecessors,
                    Rule = AuditRule.IsNotNull,
                },
                new SSIAuditCriteria {
                    Operator = AuditOperator.And,
                    ProjectField = PjField.pjTaskSuccessors,
                    Rule = AuditRule.IsNotNull
                }
            };

            var dependenciesOnSummaries = (SSIUserDefinedTaskAudit)ScheduleHealthFactory.CreateUserDefinedAudit(InspectionObjectType.Tasks, criteria);
            dependenciesOnSummaries.Name = "Dependencies on Summaries";
            dependenciesOnSummaries.Description = "This audit tests for summary tasks that have predecessors or successor dependencies.";
            dependenciesOnSummaries.RunOn100PercentComplete = true;
            dependenciesOnSummaries.RunOnZeroPercentComplete = true;
            dependenciesOnSummaries.RunOnInProgress = true;
            // Limits the user-defined audit to summary rows, skipping milestones and ordinary
            // tasks, while all three progress states stay included.
            dependenciesOnSummaries.RunOnMilestones = false;
            dependenciesOnSummaries.RunOnSummaries = true;
            dependenciesOnSummaries.RunOnTasks = false;
            list.Add(dependenciesOnSummaries);

            list.Add(ScheduleHealthFactory.CreateBRASATECBuiltInAudit(BRASATECBuiltInAuditType.DependencyOutOfSequencePerCurrentSchedule));

            PossibleAdditionalAudits = list;
        }

        /// <summary>
        /// Project-level values load before registry-level ones; the registry step needs
        /// PossibleAdditionalAudits already filled.
        /// </summary>
        protected override void GetSettings() {
            GetProjectLevelSettings();
            GetRegistryLevelSettings();
        }

        /// <summary>
        /// Loads the dock position, rebuilds the selected-audit list from the stored name string
        /// and reads the export layout. When the stored string is blank, the current selection is
        /// left as it is rather than cleared.
        /// </summary>
        private void GetRegistryLevelSettings() {
            StartupDockPosition = (TaskPaneDockPosition)RegistryHelper.GetRegistryKeyValue(regPath, "StartupDockPosition", (int)TaskPaneDockPosition.Right);
            var additionSelectedAsSemiColonDelmited = RegistryHelper.GetRegistryKeyValue(regPath, "AdditionalAuditsSelected", string.Empty);
            if(!string.IsNullOrWhiteSpace(additionSelectedAsSemiColonDelmited)) {
                // Splits on commas, the same separator SaveRegistryLevelSettings joins with; a
                // stored "A,B" yields the names A and B, each matched exactly against catalogue
                // names.
                var additionAuditSplit = additionSelectedAsSemiColonDelmited.Split(',');
                var allAdditionalAuditsList = (List<IScheduleAudit>)PossibleAdditionalAudits;
                AdditionalAuditsSelected.Clear();
                foreach(var additionalAuditName in additionAuditSplit) {
                    var fixAuditName = additionalAuditName;
                    /* This is here because on Schedule Health this is now named something different. */
                    if(additionalAuditName.Contains("Progress Posted Out of Sequence")) {
                        fixAuditName = "Dependency Out of Sequence (Per Current Schedule)";
                    }
                    // Takes the first catalogue audit whose Name matches, so the selection holds
                    // the catalogue's own objects.
                    AdditionalAuditsSelected.Add(allAdditionalAuditsList.Where(a => a.Name == fixAuditName).FirstOrDefault());
                }
            }
            var selectedXLUseLayout = RegistryHelper.GetRegistryKeyValue(regPath, "SelectedExportLayout", 0);
            // The layout is stored as an int and cast back, with 0 as the fallback when the value
            // is missing.
            SelectedExportLayout = (ExportLayout)RegistryHelper.GetRegistryKeyValue(regPath, "SelectedExportLayout", 0);
        }

        /// <summary>
        /// Reads each per-project value, falling back to the defaults SetupProjectLevelSettings
        /// registers. The exception is the four values whose setup defaults come from
        /// GetOriginalSetting, which use fixed fallbacks here. Nothing loads when no project is
        /// open.
        /// </summary>
        private void GetProjectLevelSettings() {
            var project = prjApp.Application.ActiveProject;
            if(project != null) {
                RunMissingLinksAudit = project.GetCustomProperty($"{settingsPrefix}RunMissingLinksAudit", true);
                RunNegativeLagAudit = project.GetCustomProperty($"{settingsPrefix}RunNegativeLagAudit", true);
                RunPositiveLagAudit = project.GetCustomProperty($"{settingsPrefix}RunPositiveLagAudit", true);
                RunSFDependenciesAudit = project.GetCustomProperty($"{settingsPrefix}RunSFDependenciesAudit", true);
                RunSSorFFDependenciesAudit = project.GetCustomProperty($"{settingsPrefix}RunSSorFFDependenciesAudit", true);
                RunFSDependenciesAudit = project.GetCustomProperty($"{settingsPrefix}RunFSDependenciesAudit", true);
                RunHardConstraintsAudit = project.GetCustomProperty($"{settingsPrefix}RunHardConstraintsAudit", true);
                RunHighTotalFloatAudit = project.GetCustomProperty($"{settingsPrefix}RunHighTotalFloatAudit", true);
                RunNegativeFloatAudit = project.GetCustomProperty($"{settingsPrefix}RunNegativeFloatAudit", true);
                RunHighBaselineDurationAudit = project.GetCustomProperty($"{settingsPrefix}RunHighBaselineDurationAudit", true);
                RunInvalidDatesAudit = project.GetCustomProperty($"{settingsPrefix}RunInvalidDatesAudit", true);
                RunNoWorkOrCostAudit = project.GetCustomProperty($"{settingsPrefix}RunNoWorkOrCostAudit", true);
                RunLateToBaselineFinishAudit = project.GetCustomProperty($"{settingsPrefix}RunLateToBaselineFinishAudit", true);
                RunCriticalPathTest = project.GetCustomProperty($"{settingsPrefix}RunCriticalPathTest", true);
                RunCriticalPathLengthIndex = project.GetCustomProperty($"{settingsPrefix}RunCriticalPathLengthIndex", true);
                RunBaselineExecutionIndex = project.GetCustomProperty($"{settingsPrefix}RunBaselineExecutionIndex", true);
                ExcludeInactiveTasks = project.GetCustomProperty($"{settingsPrefix}ExcludeInactiveTasks", true);
                ObserveExclusionFlag = project.GetCustomProperty($"{settingsPrefix}ObserveExclusionFlag", false);
                RunFor = project.GetCustomProperty($"{settingsPrefix}RunFor", OperationOption.AllTasks);
                ExcludeMilestones = project.GetCustomProperty($"{settingsPrefix}ExcludeMilestones", true);
                ExcludeLOEs = project.GetCustomProperty($"{settingsPrefix}ExcludeLOEs", false);
                ExcludePlanningPackages = project.GetCustomProperty($"{settingsPrefix}ExcludePlanningPackages", false);
                ExcludeSVTs = project.GetCustomProperty($"{settingsPrefix}ExcludeSVTs", false);
                ExcludeScheduleMargins = project.GetCustomProperty($"{settingsPrefix}ExcludeScheduleMargins", false);
                // Decoded separately because the stored text may not be JSON.
                TaskFieldsForExcelExport = GetSavedTaskFieldForExcelExport();
                // Recomputed so a project without the stored property still gets the 44-hour
                // threshold.
                int highBaseLineDefaultMinutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(44d, MSPDurationType.Hours, project, false);
                HighBaselineDurationMinutesDefinition = project.GetCustomProperty($"{settingsPrefix}HighBaselineDurationMinutesDefinition", highBaseLineDefaultMinutes);
                SelectedBaseline = project.GetCustomProperty($"{settingsPrefix}SelectedBaseline", MSPBaseline.Baseline);
            }
        }

        /// <summary>
        /// Reports whether any of the sixteen core Run flags is on, returning at the first true
        /// one. Selected additional audits are not counted, so with all sixteen off the result is
        /// false even when extra audits are chosen.
        /// </summary>
        public bool AtLeastOne14PointAuditIsSetToRun() {
            if (RunMissingLinksAudit) return true;
            if (RunNegativeLagAudit) return true;
            if (RunPositiveLagAudit) return true;
            if (RunSFDependenciesAudit) return true;
            if(RunSSorFFDependenciesAudit) return true;
            if(RunFSDependenciesAudit) return true;
            if(RunHardConstraintsAudit) return true;
            if(RunHighTotalFloatAudit) return true;
            if(RunNegativeFloatAudit) return true;
            if(RunHighBaselineDurationAudit) return true;
            if(RunInvalidDatesAudit) return true;
            if(RunNoWorkOrCostAudit) return true;
            if(RunLateToBaselineFinishAudit) return true;
            if(RunCriticalPathTest) return true;
            if(RunCriticalPathLengthIndex) return true;
            if(RunBaselineExecutionIndex) return true;
            return false;
        }

        /// <summary>
        /// Writes project values, then registry values, and always reports true; exceptions from
        /// either step are not caught here.
        /// </summary>
        public bool Save() {
            SaveProjectLevelSettings();
            SaveRegistryLevelSettings();
            return true;
        }
        
        /// <summary>
        /// Stores the selection as a comma-joined list of audit names, skipping entries that are
        /// not IScheduleAudit. An empty selection stores an empty string, which
        /// GetRegistryLevelSettings treats as nothing to load.
        /// </summary>
        private void SaveRegistryLevelSettings() {
            if (AdditionalAuditsSelected.Count > 0) {
                var addedAuditNames = new List<string>();
                foreach(var o in AdditionalAuditsSelected) {
                    var audit = o as IScheduleAudit;
                    if(audit != null) {
                        addedAuditNames.Add(audit.Name);
                    }
                }
                RegistryHelper.SaveRegistryKeyValue(regPath, "AdditionalAuditsSelected", string.Join(",", addedAuditNames));
            } else {
                RegistryHelper.SaveRegistryKeyValue(regPath, "AdditionalAuditsSelected", string.Empty);
            }
            RegistryHelper.SaveRegistryKeyValue(regPath, "SelectedExportLayout", (int)SelectedExportLayout);
        }

        /// <summary>
        /// Writes every per-project value, including those the change handler already wrote; RunFor
        /// goes in as an int and the export fields as JSON text.
        /// </summary>
        private void SaveProjectLevelSettings() {
            var project = prjApp.Application.ActiveProject;
            if(project != null) {
                project.SetCustomProperty($"{settingsPrefix}RunMissingLinksAudit", RunMissingLinksAudit);
                project.SetCustomProperty($"{settingsPrefix}RunNegativeLagAudit", RunNegativeLagAudit);
                project.SetCustomProperty($"{settingsPrefix}RunPositiveLagAudit", RunPositiveLagAudit);
                project.SetCustomProperty($"{settingsPrefix}RunSFDependenciesAudit", RunSFDependenciesAudit);
                project.SetCustomProperty($"{settingsPrefix}RunSSorFFDependenciesAudit", RunSSorFFDependenciesAudit);
                project.SetCustomProperty($"{settingsPrefix}RunFSDependenciesAudit", RunFSDependenciesAudit);
                project.SetCustomProperty($"{settingsPrefix}RunHardConstraintsAudit", RunHardConstraintsAudit);
                project.SetCustomProperty($"{settingsPrefix}RunHighTotalFloatAudit", RunHighTotalFloatAudit);
                project.SetCustomProperty($"{settingsPrefix}RunNegativeFloatAudit", RunNegativeFloatAudit);
                project.SetCustomProperty($"{settingsPrefix}RunHighBaselineDurationAudit", RunHighBaselineDurationAudit);
                project.SetCustomProperty($"{settingsPrefix}RunInvalidDatesAudit", RunInvalidDatesAudit);
                project.SetCustomProperty($"{settingsPrefix}RunNoWorkOrCostAudit", RunNoWorkOrCostAudit);
                project.SetCustomProperty($"{settingsPrefix}RunLateToBaselineFinishAudit", RunLateToBaselineFinishAudit);
                project.SetCustomProperty($"{settingsPrefix}RunCriticalPathTest", RunCriticalPathTest);
                project.SetCustomProperty($"{settingsPrefix}RunCriticalPathLengthIndex", RunCriticalPathLengthIndex);
                project.SetCustomProperty($"{settingsPrefix}RunBaselineExecutionIndex", RunBaselineExecutionIndex);
                project.SetCustomProperty($"{settingsPrefix}HighBaselineDurationMinutesDefinition", HighBaselineDurationMinutesDefinition);
                project.SetCustomProperty($"{settingsPrefix}TaskFieldsForExcelExport", JsonConvert.SerializeObject(TaskFieldsForExcelExport));
                project.SetCustomProperty($"{settingsPrefix}ExcludeInactiveTasks", ExcludeInactiveTasks);
                project.SetCustomProperty($"{settingsPrefix}ObserveExclusionFlag", ObserveExclusionFlag);
                project.SetCustomProperty($"{settingsPrefix}RunFor", (int)RunFor);
                project.SetCustomProperty($"{settingsPrefix}ExcludeMilestones", ExcludeMilestones);
                project.SetCustomProperty($"{settingsPrefix}ExcludeLOEs", ExcludeLOEs);
                project.SetCustomProperty($"{settingsPrefix}ExcludePlanningPackages", ExcludePlanningPackages);
                project.SetCustomProperty($"{settingsPrefix}ExcludeSVTs", ExcludeSVTs);
                project.SetCustomProperty($"{settingsPrefix}ExcludeScheduleMargins", ExcludeScheduleMargins);
                project.SetCustomProperty($"{settingsPrefix}SelectedBaseline", SelectedBaseline);
            }
        }

        /// <summary>
        /// Writes the whole object as indented JSON to &lt;settingsName&gt;.json in the settings
        /// directory, leaving out JsonIgnore members. Returns false when FileHelper.GetSafePath
        /// rejects the name or when any exception is thrown, such as an I/O failure. An existing
        /// file with the same name is overwritten.
        /// </summary>
        public bool SaveAs(string settingsName) {
            try {
                string filename = $"{settingsName}.json";
                if(!(FileHelper.GetSafePath(GetSettingsDirectoryPath(), filename, out string filePath))) return false;

                var jsonSettings = new JsonSerializerSettings() { Formatting = Newtonsoft.Json.Formatting.Indented };
                string serializedSettings = JsonConvert.SerializeObject(this, jsonSettings);
                System.IO.File.WriteAllText(filePath, serializedSettings);
                return true;
            } catch(Exception) {
                return false;
            }
        }

        /// <summary>
        /// Restores defaults in memory and does not call Save. Even so, while events are hooked,
        /// assignments to properties the change handler watches, such as ExcludeMilestones and
        /// RunFor, reach the project at once. The dock position is not reset.
        /// </summary>
        public void ResetToDefault() {
			// Assigned to the field directly, so no change notification is raised for Name.
			name = string.Empty;
			RunMissingLinksAudit = true;
			RunNegativeLagAudit = true;
			RunPositiveLagAudit = true;
			RunSFDependenciesAudit = true;
			RunSSorFFDependenciesAudit = true;
			RunFSDependenciesAudit = true;
			RunHardConstraintsAudit = true;
			RunHighTotalFloatAudit = true;
			RunNegativeFloatAudit = true;
			RunHighBaselineDurationAudit = true;
			RunInvalidDatesAudit = true;
			RunNoWorkOrCostAudit = true;
			RunLateToBaselineFinishAudit = true;
			RunCriticalPathTest = true;
			RunCriticalPathLengthIndex = true;
			RunBaselineExecutionIndex = true;
			AdditionalAuditsSelected.Clear();

            // Recomputes the 44-hour threshold against the active project, the same value
            // SetupProjectLevelSettings registers.
            int highBaseLineDefaultMinutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(44d, MSPDurationType.Hours, prjApp.Application.ActiveProject, false);
            HighBaselineDurationMinutesDefinition = highBaseLineDefaultMinutes;

			// Clears the four task definitions to the default PjField and an empty match value.
			LOETaskDefinition.Field = default(PjField);
			LOETaskDefinition.Value = string.Empty;
			SVTTaskDefinition.Field = default(PjField);
			SVTTaskDefinition.Value = string.Empty;
			PlannningPackageTaskDefinition.Field = default(PjField);
			PlannningPackageTaskDefinition.Value = string.Empty;
			ScheduleMarginTaskDefinition.Field = default(PjField);
			ScheduleMarginTaskDefinition.Value = string.Empty;

            // A non-null export list is replaced through the property by a new empty array, so a
            // change notification fires; a null list stays null.
            if(TaskFieldsForExcelExport != null) {
                var fields = TaskFieldsForExcelExport.ToList();
                fields.Clear();
                TaskFieldsForExcelExport = fields.ToArray();
            }
            
			CriticalPathSettings.CriticalPathMethod = CriticalPathIdentificationMethod.MSProjectCriticalField;
            CriticalPathSettings.PathFocusTaskUniqueID = -1;

            ExcludeMilestones = true;
			ExcludeLOEs = false;
			ExcludePlanningPackages = false;
			ExcludeSVTs = false;
			ExcludeScheduleMargins = false;

			ExcludeInactiveTasks = true;
			ObserveExclusionFlag = false;
			ExclusionFlagField = PjField.pjTaskFlag10;
			RunFor = OperationOption.AllTasks;
			SelectedExportLayout = ExportLayout.Vertical;
			SelectedBaseline = MSPBaseline.Baseline;
		}

        /// <summary>
        /// Attaches this class's handler and then the base class's. Call it once: each call adds
        /// the handler again, and a double attachment makes every write happen twice.
        /// </summary>
        public void HookupEvents() {
            PropertyChanged += FourteenPointSettings_PropertyChanged;
            HookupDCMAAuditSettingsBaseEvents();
        }

        /// <summary>
        /// Removes what HookupEvents attached; Dispose does only this.
        /// </summary>
        public void UnhookEvents() {
            PropertyChanged -= FourteenPointSettings_PropertyChanged;
            UnhookDCMAAuditSettingsBaseEvents();
        }

        public void Dispose() {
            UnhookEvents();
        }

        /// <summary>
        /// Returns a deep copy built by DeepClone.
        /// </summary>
        public object Clone() {
            return DeepClone();
        }

        /// <summary>
        /// Copies by serializing this object to JSON and deserializing a new one through the
        /// parameterless constructor, so the copy shares no collections with the original. The
        /// selected audits are then rebound by name to the copy's catalogue instances, and the
        /// copy's handler is attached last.
        /// </summary>
        private IFourteenPointSettings DeepClone() {
            var jsonSettings = new JsonSerializerSettings() { Formatting = Newtonsoft.Json.Formatting.Indented };
            var clone = JsonConvert.DeserializeObject<FourteenPointSettings>(
                JsonConvert.SerializeObject(this, jsonSettings), jsonSettings);
            // This is the List the clone's own constructor built, since the property is JsonIgnore
            // and deserialization leaves it alone.
            var possibleAdditionalAudits = (List<IScheduleAudit>)clone.PossibleAdditionalAudits;
            var additionalAuditsSelected = new ObservableCollection<IScheduleAudit>();

            /* This is to get around the issue with Newtonsoft serializing interface types */
            foreach (var o in clone.AdditionalAuditsSelected) {
                var cloneAudit = o as IScheduleAudit;
                if (cloneAudit != null) {
                    // Matches by Name, so the entry added is the clone's catalogue instance rather
                    // than the deserialized object.
                    var audit = possibleAdditionalAudits.Where(a => a.Name == cloneAudit.Name).FirstOrDefault();
                    additionalAuditsSelected.Add(audit);
                }
            }

            clone.AdditionalAuditsSelected = additionalAuditsSelected;

            // Hooked only after every value is filled in, so building the clone wrote nothing to
            // the project or registry.
            clone.HookupEvents();
            return clone;
        }

        /// <summary>
        /// Reads the stored export field list, falling back to the current in-memory array as JSON
        /// when the property is missing. Text that is not a JSON array is read as comma-separated
        /// enum names, each parsed with Enum.Parse; names that fail are dropped, and the cleaned
        /// list is written back as JSON and read again. For example, "pjTaskName,notAField" becomes
        /// a one-element array holding pjTaskName.
        /// </summary>
        private PjField[] GetSavedTaskFieldForExcelExport() {
            PjField[] toRet;
            Project project = prjApp.Application.ActiveProject;
            string taskFieldsForExcelExport = project.GetCustomProperty($"{settingsPrefix}TaskFieldsForExcelExport", JsonConvert.SerializeObject(TaskFieldsForExcelExport));
            
            try {
                toRet = JsonConvert.DeserializeObject<PjField[]>(taskFieldsForExcelExport);
            }
            catch (Exception) {
                var splitFields = taskFieldsForExcelExport.Split(',');
                var fixedFields = new List<PjField>();
                foreach(var field in splitFields) {
                    try {
                        var pjField = (PjField)(Enum.Parse(typeof(PjField), field));
                        fixedFields.Add(pjField);
                    } catch(Exception) {
                        /* Don't add the field to the fixedFields list if the pjfield parse was not sucessfull */
                    }
                }
                // Newtonsoft writes the enum values as numbers here, so later reads take the JSON
                // path.
                project.SetCustomProperty($"{settingsPrefix}TaskFieldsForExcelExport", JsonConvert.SerializeObject(fixedFields));
                taskFieldsForExcelExport = project.GetCustomProperty($"{settingsPrefix}TaskFieldsForExcelExport", JsonConvert.SerializeObject(TaskFieldsForExcelExport));
                toRet = JsonConvert.DeserializeObject<PjField[]>(taskFieldsForExcelExport);
            }
            return toRet;
        }

        /// <summary>
        /// Builds the folder under the install directory where SaveAs writes named settings files,
        /// Settings\Schedule Health Settings\14 Point Settings. It resolves the application from
        /// the container on each call.
        /// </summary>
        public static string GetSettingsDirectoryPath() {
            return System.IO.Path.Combine(ContainerLocator.Container.Resolve<IAldeTix>().InstallDirectory, "Settings", "Schedule Health Settings", "14 Point Settings");
        }
    }
}
