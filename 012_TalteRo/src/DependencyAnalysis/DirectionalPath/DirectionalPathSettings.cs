/*
 * Holds the Directional Path tool's options and stores most of them as custom properties on the
 * active project, with one option kept in the registry. First-time values are seeded from the
 * older trace tools' registry and project settings. The constructor sets both registry paths and
 * then reads the registry option. Project-level setup and loading happen in the protected
 * overrides, which nothing in this class calls directly. GetSettingNameFromPropertyName maps each
 * property name to its stored key, bulk loads detach the PropertyChanged handler so their
 * assignments do not reach it, and a reflection-based snapshot can save every public property in
 * memory and restore it later.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using CyraVik.Common;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;
using System;
using System.Collections.Generic;
using System.Reflection;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public class DirectionalPathSettings : DependencyPathToolSettings
    {
        private DirectionalPathDirection _pathDirection;
        private PathDependencyRange _dependencyRange;
        private double _DrivingSlackToleranceValue;
        private bool _excludeCompletedTasks;
        private bool _ignoreConstraints;
        private bool _ignoreLevelingDelay;
        private bool _calculateNearPaths;
        private int _numberOfNearPathsToCalculate;
        private NearDirectionalPathDefinition _nearPathsDefinition;
        private int _nearPathSlackAdder;
        private PjField _drivingSlackLogField;
        /// <summary>
        /// Snapshot of property values keyed by property name. SaveConfigurationInMemory fills it,
        /// SetSavedConfiguration reads it, and Dispose sets it to null.
        /// </summary>
        private Dictionary<string, object> _configurationDictionary = new Dictionary<string, object>();

        /// <summary>
        /// Registry key of the older trace tools, used only to seed first-time values. It is set in
        /// the constructor before any method reads it.
        /// </summary>
        private string _oldTraceToolsRegPath;
        /// <summary>
        /// Member names double as storage keys: each ToString() result is the custom property or
        /// registry value name, so renaming a member changes where a setting is read and written.
        /// The new modifier hides a same-named member of the base class.
        /// </summary>
        private new enum DirectionalPathSetting
        {
            DP_Direction,
            DP_DependencyRange,
            DP_DisplayOption,
            DP_IgnoreConstraints,
            DP_SeparateParallelPaths,
            DP_SlackToleranceValue,
            DP_DrivingSlackLogField,
            DP_TraceLogField,
            DP_ExcludeCompletedTasks,
            DP_ClearPriorLogs,
            DP_IgnoreLevelingDelay,
            DP_ChangeOutputView,
            DP_OutputView,
            DP_ChangeOutputTable,
            DP_OutputTable,
            DP_CalculateNearPaths,
            DP_NumberOfNearPathsToCalc,
            DP_NearPathsDefintion,
            DP_NearPathSlackAdder,
            DP_AutomaticallyNavigateToPathAnalysisTab

        }

        /// <summary>
        /// Names of custom properties the older trace tools kept on the project; ToString() gives
        /// the key that is read.
        /// </summary>
        private enum OldTraceToolProjectLevelSettingName
        {
            TraceTextLog,
            SSIDrivingSlack
        }

        /// <summary>
        /// Value names under the older trace tools' registry key, read by
        /// GetOldRegistryLevelSetting and SetupRegistryLevelSettings.
        /// </summary>
        private enum OldTraceToolRegistryLevelSettingName
        {
            ClearPriorLogs,
            DisableAutoNav,
            DisplayOption,
            ExcludeCompletedTasks,
            GetAllDependencies,
            IgnoreConstraints,
            PathSlackToleranceValue,
            SecondaryPathSettings,
            SeparateParallelPaths,
            TertiaryPathSettings,
            TracePathOption
        }

        /// <summary>
        /// Selects which legacy near-path JSON value GetLegacyNearPathSettingsFromRegistry reads.
        /// </summary>
        private enum OldTraceToolNearPathLevel
        {
            Secondary,
            Tertiary
        }

        [SettingStorage(SettingStorageLocation.Registry)]
        public DirectionalPathDirection PathDirection
        {
            get { return _pathDirection; }
            set { SetProperty(ref _pathDirection, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public PathDependencyRange DependencyRange
        {
            get { return _dependencyRange; }
            set { SetProperty(ref _dependencyRange, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public double DrivingSlackToleranceValue
        {
            get { return _DrivingSlackToleranceValue; }
            set { SetProperty(ref _DrivingSlackToleranceValue, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public bool ExcludeCompletedTasks
        {
            get { return _excludeCompletedTasks; }
            set { SetProperty(ref _excludeCompletedTasks, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public bool IgnoreConstraints
        {
            get { return _ignoreConstraints; }
            set { SetProperty(ref _ignoreConstraints, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public bool IgnoreLevelingDelay
        {
            get { return _ignoreLevelingDelay; }
            set { SetProperty(ref _ignoreLevelingDelay, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public bool CalculateNearPaths
        {
            get { return _calculateNearPaths; }
            set { SetProperty(ref _calculateNearPaths, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public int NumberOfNearPathsToCalculate
        {
            get { return _numberOfNearPathsToCalculate; }
            set { SetProperty(ref _numberOfNearPathsToCalculate, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public NearDirectionalPathDefinition NearPathsDefinition
        {
            get { return _nearPathsDefinition; }
            set { SetProperty(ref _nearPathsDefinition, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public int NearPathSlackAdder
        {
            get { return _nearPathSlackAdder; }
            set { SetProperty(ref _nearPathSlackAdder, value); }
        }
        [SettingStorage(SettingStorageLocation.Registry)]
        public PjField DrivingSlackLogField
        {
            get { return _drivingSlackLogField; }
            set { SetProperty(ref _drivingSlackLogField, value); }
        }

        /// <summary>
        /// Both registry paths must be set before SetupRegistryLevelSettings and
        /// GetRegistryLevelSettings run, because each reads from them. The handler is attached last
        /// so the initial registry load does not reach it.
        /// </summary>
        public DirectionalPathSettings(IAldeTix ssiApp)
        {
            RegistryPath = ssiApp.BaseRegistryPath + @"\Default Settings\Default Directional Path Tool Settings";
            _oldTraceToolsRegPath = ssiApp.BaseRegistryPath + @"\Default Settings\Default Trace Tools Settings";
            SetupRegistryLevelSettings();
            GetRegistryLevelSettings();
            PropertyChanged += DependencyPathToolSettings_PropertyChanged;
        }

        /// <summary>
        /// Translates a property name into the key it is stored under, e.g.
        /// nameof(DrivingSlackToleranceValue) gives "DP_SlackToleranceValue" and
        /// nameof(NumberOfNearPathsToCalculate) gives "DP_NumberOfNearPathsToCalc". Any property
        /// not listed returns null. Several keys differ from their property names, so a new setting
        /// needs its own case here.
        /// </summary>
        protected override string GetSettingNameFromPropertyName(string propertyName)
        {
            switch (propertyName)
            {
                case nameof(PathDirection):
                    return DirectionalPathSetting.DP_Direction.ToString();
                case nameof(DependencyRange):
                    return DirectionalPathSetting.DP_DependencyRange.ToString();
                case nameof(DisplayOption):
                    return DirectionalPathSetting.DP_DisplayOption.ToString();
                case nameof(IgnoreConstraints):
                    return DirectionalPathSetting.DP_IgnoreConstraints.ToString();
                case nameof(SeparateParallelPaths):
                    return DirectionalPathSetting.DP_SeparateParallelPaths.ToString();
                case nameof(DrivingSlackToleranceValue):
                    return DirectionalPathSetting.DP_SlackToleranceValue.ToString();
                case nameof(DrivingSlackLogField):
                    return DirectionalPathSetting.DP_DrivingSlackLogField.ToString();
                case nameof(TraceLogField):
                    return DirectionalPathSetting.DP_TraceLogField.ToString();
                case nameof(ExcludeCompletedTasks):
                    return DirectionalPathSetting.DP_ExcludeCompletedTasks.ToString();
                case nameof(ClearPriorLogs):
                    return DirectionalPathSetting.DP_ClearPriorLogs.ToString();
                case nameof(IgnoreLevelingDelay):
                    return DirectionalPathSetting.DP_IgnoreLevelingDelay.ToString();
                case nameof(ChangeOutputView):
                    return DirectionalPathSetting.DP_ChangeOutputView.ToString();
                case nameof(OutputView):
                    return DirectionalPathSetting.DP_OutputView.ToString();
                case nameof(ChangeOutputTable):
                    return DirectionalPathSetting.DP_ChangeOutputTable.ToString();
                case nameof(OutputTable):
                    return DirectionalPathSetting.DP_OutputTable.ToString();
                case nameof(CalculateNearPaths):
                    return DirectionalPathSetting.DP_CalculateNearPaths.ToString();
                case nameof(NumberOfNearPathsToCalculate):
                    return DirectionalPathSetting.DP_NumberOfNearPathsToCalc.ToString();
                case nameof(NearPathsDefinition):
                    return DirectionalPathSetting.DP_NearPathsDefintion.ToString();
                case nameof(NearPathSlackAdder):
                    return DirectionalPathSetting.DP_NearPathSlackAdder.ToString();
                case nameof(AutomaticallyNavigateToPathAnalysisTab):
                    return DirectionalPathSetting.DP_AutomaticallyNavigateToPathAnalysisTab.ToString();
                default:
                    return null;
            }
        }

        /// <summary>
        /// Seeds the auto-navigate value from the old DisableAutoNav flag, inverted. An old value
        /// of false yields true, and a missing old value falls back to true, which yields false.
        /// </summary>
        protected override void SetupRegistryLevelSettings()
        {
            var oldautonav = RegistryHelper.GetRegistryKeyValue(_oldTraceToolsRegPath, OldTraceToolRegistryLevelSettingName.DisableAutoNav.ToString(), true);
            RegistryHelper.CreateRegistryKey(RegistryPath, DirectionalPathSetting.DP_AutomaticallyNavigateToPathAnalysisTab.ToString(), !oldautonav);
        }

        /// <summary>
        /// Reads auto-navigate from the tool's own registry key, falling back to false when the
        /// value is absent.
        /// </summary>
        protected override void GetRegistryLevelSettings()
        {
            AutomaticallyNavigateToPathAnalysisTab = RegistryHelper.GetRegistryKeyValue(RegistryPath, DirectionalPathSetting.DP_AutomaticallyNavigateToPathAnalysisTab.ToString(), false);
        }

        /// <summary>
        /// Creates the project custom properties in four groups, using values from the older trace
        /// tools where they exist and fixed defaults otherwise.
        /// </summary>
        protected override void SetupProjectLevelSettings()
        {
            SetupDependencySelectionProjectLevelSettings();
            SetupOutputDisplayProjectLevelSettings();
            SetupNearPathOptions();
            SetupLoggingOptions();
        }

        private void SetupDependencySelectionProjectLevelSettings()
        {
            // Direction falls back to Predecessors when the old TracePathOption value is empty; a
            // numeric string such as "1" becomes the enum member with that value.
            Project.AddCustomProperty(DirectionalPathSetting.DP_Direction.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.TracePathOption, DirectionalPathDirection.Predecessors));
            // A value is computed only when the range property is missing. The old
            // GetAllDependencies flag, passed as the fallback, picks AllDependencies when it reads
            // true and the slack-limited range otherwise.
            if (!Project.DoesCustomPropertyExist(DirectionalPathSetting.DP_DependencyRange.ToString()))
            {
                var range = Project.GetCustomProperty(DirectionalPathSetting.DP_DependencyRange.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.GetAllDependencies, false)) ?
                    PathDependencyRange.AllDependencies :
                    PathDependencyRange.DependenciesLessThanOrEqualToDrivingSlackValue;
                Project.AddCustomProperty(DirectionalPathSetting.DP_DependencyRange.ToString(), range);
            }
            // The old tolerance is parsed as a double with the current culture, so a stored "2.5"
            // stays 2.5 and unparsable text gives 0.0.
            Project.AddCustomProperty(DirectionalPathSetting.DP_SlackToleranceValue.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.PathSlackToleranceValue, 0.0));
            // Excluding completed tasks defaults to true when no old value exists.
            Project.AddCustomProperty(DirectionalPathSetting.DP_ExcludeCompletedTasks.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.ExcludeCompletedTasks, true));
            Project.AddCustomProperty(DirectionalPathSetting.DP_IgnoreConstraints.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.IgnoreConstraints, false));
            // Leveling delay has no older trace-tool value to carry over, so it starts as false.
            Project.AddCustomProperty(DirectionalPathSetting.DP_IgnoreLevelingDelay.ToString(), false);
        }

        private void SetupOutputDisplayProjectLevelSettings()
        {
            // The display option falls back to Waterfall, and OutputView and OutputTable start as
            // the project's current view and table.
            Project.AddCustomProperty(DirectionalPathSetting.DP_DisplayOption.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.DisplayOption, TracePathDisplayOption.Waterfall));
            Project.AddCustomProperty(DirectionalPathSetting.DP_SeparateParallelPaths.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.SeparateParallelPaths, false));
            Project.AddCustomProperty(DirectionalPathSetting.DP_ChangeOutputView.ToString(), false);
            Project.AddCustomProperty(DirectionalPathSetting.DP_OutputView.ToString(), Project.CurrentView);
            Project.AddCustomProperty(DirectionalPathSetting.DP_ChangeOutputTable.ToString(), false);
            Project.AddCustomProperty(DirectionalPathSetting.DP_OutputTable.ToString(), Project.CurrentTable);
        }

        private void SetupNearPathOptions()
        {
            // Near paths start off, with 2 paths, the NextClosestPath definition and a slack adder
            // of 10. GetProjectLevelSettings uses the same values as its fallbacks.
            Project.AddCustomProperty(DirectionalPathSetting.DP_CalculateNearPaths.ToString(), false);
            Project.AddCustomProperty(DirectionalPathSetting.DP_NumberOfNearPathsToCalc.ToString(), 2);
            Project.AddCustomProperty(DirectionalPathSetting.DP_NearPathsDefintion.ToString(), NearDirectionalPathDefinition.NextClosestPath);
            Project.AddCustomProperty(DirectionalPathSetting.DP_NearPathSlackAdder.ToString(), 10);
        }

        private void SetupLoggingOptions()
        {
            Project.AddCustomProperty(DirectionalPathSetting.DP_ClearPriorLogs.ToString(), GetOldRegistryLevelSetting(OldTraceToolRegistryLevelSettingName.ClearPriorLogs, false));
            Project.AddCustomProperty(DirectionalPathSetting.DP_TraceLogField.ToString(), GetLegacyTraceLogField());
            // The old driving-slack field is a string property holding a field number. A missing
            // or non-numeric value parses as 0 and becomes (PjField)0.
            var drvLogField = (PjField)(Int32.TryParse(Project.GetCustomProperty<string>(OldTraceToolProjectLevelSettingName.SSIDrivingSlack.ToString(), "0"), out int r) ? r : 0);
            Project.AddCustomProperty(DirectionalPathSetting.DP_DrivingSlackLogField.ToString(), drvLogField);
        }

        /// <summary>
        /// Reads the old secondary or tertiary near-path JSON from the registry and deserializes
        /// it. An empty value, or JSON that fails to deserialize, gives null.
        /// </summary>
        private NearDrivingPathSettings GetLegacyNearPathSettingsFromRegistry(OldTraceToolNearPathLevel level)
        {
            String settingName;
            if (level == OldTraceToolNearPathLevel.Secondary)
            {
                settingName = TraceToolsSetting.SecondaryPathSettings.ToString();
            }
            else
            {
                settingName = TraceToolsSetting.TertiaryPathSettings.ToString();
            }
            var jsonSetting = RegistryHelper.GetRegistryKeyValue<String>(_oldTraceToolsRegPath, settingName, String.Empty);
            if (string.IsNullOrWhiteSpace(jsonSetting))
            {
                return null;
            }
            NearDrivingPathSettings nps;
            try
            {
                nps = JsonConvert.DeserializeObject<NearDrivingPathSettings>(jsonSetting);
            }
            catch (Exception)
            {
                nps = null;
            }
            return nps;
        }
        
        /// <summary>
        /// Loads every project-level property from the project's custom properties, each with the
        /// same fallback its setup method writes, and does nothing when no project is set. The
        /// handler is detached for the whole load so these assignments do not reach it.
        /// </summary>
        protected override void GetProjectLevelSettings()
        {
            if (Project == null)
            {
                return;
            }
            PropertyChanged -= DependencyPathToolSettings_PropertyChanged;
            PathDirection = Project.GetCustomProperty<DirectionalPathDirection>(DirectionalPathSetting.DP_Direction.ToString(), DirectionalPathDirection.Predecessors);
            DependencyRange = Project.GetCustomProperty<PathDependencyRange>(DirectionalPathSetting.DP_DependencyRange.ToString(), PathDependencyRange.DependenciesLessThanOrEqualToDrivingSlackValue);
            // The tolerance is read as an int and widened into the double property.
            DrivingSlackToleranceValue = Project.GetCustomProperty<int>(DirectionalPathSetting.DP_SlackToleranceValue.ToString(), 0);
            ExcludeCompletedTasks = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_ExcludeCompletedTasks.ToString(), true);
            IgnoreConstraints = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_IgnoreConstraints.ToString(), false);
            IgnoreLevelingDelay = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_IgnoreLevelingDelay.ToString(), false);
            DisplayOption = Project.GetCustomProperty<TracePathDisplayOption>(DirectionalPathSetting.DP_DisplayOption.ToString(), TracePathDisplayOption.Waterfall);
            SeparateParallelPaths = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_SeparateParallelPaths.ToString(), false);
            ChangeOutputView = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_ChangeOutputView.ToString(), false);
            OutputView = Project.GetCustomProperty<string>(DirectionalPathSetting.DP_OutputView.ToString(), Project.CurrentView);
            ChangeOutputTable = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_ChangeOutputTable.ToString(), false);
            OutputTable = Project.GetCustomProperty<string>(DirectionalPathSetting.DP_OutputTable.ToString(), Project.CurrentTable);
            CalculateNearPaths = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_CalculateNearPaths.ToString(), false);
            NumberOfNearPathsToCalculate = Project.GetCustomProperty<int>(DirectionalPathSetting.DP_NumberOfNearPathsToCalc.ToString(), 2);
            NearPathsDefinition = Project.GetCustomProperty<NearDirectionalPathDefinition>(DirectionalPathSetting.DP_NearPathsDefintion.ToString(), NearDirectionalPathDefinition.NextClosestPath);
            NearPathSlackAdder = Project.GetCustomProperty<int>(DirectionalPathSetting.DP_NearPathSlackAdder.ToString(), 10);
            ClearPriorLogs = Project.GetCustomProperty<bool>(DirectionalPathSetting.DP_ClearPriorLogs.ToString(), false);
            // DrivingSlackLogField falls back to PjField's zero value, while TraceLogField below
            // falls back to pjTaskText10.
            DrivingSlackLogField = Project.GetCustomProperty<PjField>(DirectionalPathSetting.DP_DrivingSlackLogField.ToString(), default(PjField));
            TraceLogField = Project.GetCustomProperty<PjField>(DirectionalPathSetting.DP_TraceLogField.ToString(), PjField.pjTaskText10);
            PropertyChanged += DependencyPathToolSettings_PropertyChanged;
        }

        /// <summary>
        /// Reads an older trace-tool registry value as text and converts it to T: enums through
        /// their integer value, then int, double, bool and string. Any other T, unparsable text or
        /// an empty value returns defaultValue. For example, "True" as bool gives true, "1" as bool
        /// gives defaultValue because bool.TryParse accepts only true or false, and "3" as an enum
        /// gives the value 3 even when no member defines it.
        /// </summary>
        private T GetOldRegistryLevelSetting<T>(OldTraceToolRegistryLevelSettingName oldSetting, T defaultValue)
        {
            var stringValue = RegistryHelper.GetRegistryKeyValue<String>(_oldTraceToolsRegPath, oldSetting.ToString(), String.Empty);
            if (string.IsNullOrWhiteSpace(stringValue))
            {
                return defaultValue;
            }

            try
            {
                var t = typeof(T);
                if (t.IsEnum && int.TryParse(stringValue, out int result))
                {
                    return (T)Enum.ToObject(t, result);
                }
                if (t == typeof(int) && int.TryParse(stringValue, out int intres))
                {
                    return (T)(object)intres;
                }
                if (t == typeof(double) && double.TryParse(stringValue, out double doubleres))
                {
                    return (T)(object)doubleres;
                }
                if (t == typeof(bool) && bool.TryParse(stringValue, out bool boolres))
                {
                    return (T)(object)boolres;
                }
                if (t == typeof(string))
                {
                    return (T)(object)stringValue;
                }
                return defaultValue;
            }
            catch
            {
                return defaultValue;
            }
        }

        /// <summary>
        /// Reads an older trace-tool project property as a PjField, falling back to defaultValue.
        /// </summary>
        private PjField GetOldProjectLevelSetting(OldTraceToolProjectLevelSettingName oldSetting, PjField defaultValue)
        {
            return Project.GetCustomProperty<PjField>(oldSetting.ToString(), defaultValue);
        }

        /// <summary>
        /// Resets the path options to a plain driving path in the given direction: near paths off,
        /// zero tolerance, constraints and leveling delay not ignored, and the slack-limited range.
        /// Every other option keeps its value, and the handler is detached so these changes do not
        /// reach it.
        /// </summary>
        public void SetOptionsToBasicDirectionalPathConfiguration(DirectionalPathDirection dir)
        {
            PropertyChanged -= DependencyPathToolSettings_PropertyChanged;
            CalculateNearPaths = false;
            PathDirection = dir;
            DrivingSlackToleranceValue = 0;
            IgnoreConstraints = false;
            IgnoreLevelingDelay = false;
            DependencyRange = PathDependencyRange.DependenciesLessThanOrEqualToDrivingSlackValue;
            PropertyChanged += DependencyPathToolSettings_PropertyChanged;
        }

        /// <summary>
        /// Snapshots every public property by name, including inherited ones. Clearing first makes
        /// each call replace the prior snapshot instead of throwing on duplicate keys.
        /// </summary>
        public void SaveConfigurationInMemory()
        {
            _configurationDictionary.Clear();
            foreach (var prop in this.GetType().GetProperties())
            {
                _configurationDictionary.Add(prop.Name, prop.GetValue(this));
            }
        }

        /// <summary>
        /// Writes the snapshot back onto each property whose name it holds, skipping any whose set
        /// throws, such as a property without a setter. Without a prior SaveConfigurationInMemory
        /// call, nothing is restored.
        /// </summary>
        public void SetSavedConfiguration()
        {
            PropertyChanged -= DependencyPathToolSettings_PropertyChanged;
            foreach (var prop in this.GetType().GetProperties())
            {
                if (_configurationDictionary.ContainsKey(prop.Name))
                {
                    try
                    {
                        prop.SetValue(this, _configurationDictionary[prop.Name]);
                    }
                    catch
                    {
                    }
                }
            }
            PropertyChanged += DependencyPathToolSettings_PropertyChanged;
        }

        /// <summary>
        /// Detaches the handler and drops both the snapshot and the project reference.
        /// </summary>
        public override void Dispose()
        {
            PropertyChanged -= DependencyPathToolSettings_PropertyChanged;
            _configurationDictionary.Clear();
            _configurationDictionary = null;
            Project = null;
        }
    }
}
