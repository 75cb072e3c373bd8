/*
 * Holds the connecting path tool's options and decides where each is stored: automatic navigation
 * to the path analysis tab lives in the registry under the application's base path, and the rest
 * live as custom properties of the project file. Each option's storage key is the name of a member
 * of the private setting enum, and GetSettingNameFromPropertyName maps a property name to that
 * key. The Setup methods create entries with defaults, the Get methods load them into the
 * properties, and the registry pair runs in the constructor.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using CyraVik.Common;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;

namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPathSettings : DependencyPathToolSettings
    {
        /// <summary>
        /// Member names are the literal keys written to the registry and file properties through
        /// ToString, so renaming a member orphans values already saved under the old name.
        /// </summary>
        private enum ConnectingPathSetting
        {
            CP_DisplayOption,
            CP_SeparateParallelPaths,
            CP_CalcDrivingSlackFromStartTask,
            CP_DrivingSlackFromStartTaskField,
            CP_CalcDrivingSlackToEndTask,
            CP_DrivingSlackToEndTaskField,
            CP_TraceLogField,
            CP_ClearPriorLogs,
            CP_ChangeOutputView,
            CP_OutputView,
            CP_ChangeOutputTable,
            CP_OutputTable,
            CP_AutomaticallyNavigateToPathAnalysisTab,
        }

        private bool _calculateDrivingSlackFromStartTask;
        /// <summary>
        /// Stored with the project file, so each project keeps its own choice about writing slack
        /// counted from the path's start task.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public bool CalculateDrivingSlackFromStartTask
        {
            get => _calculateDrivingSlackFromStartTask;
            set => SetProperty(ref _calculateDrivingSlackFromStartTask, value);
        }

        /// <summary>
        /// Task field that receives the from-start slack in days; defaults to Number10 when the
        /// project has no saved value.
        /// </summary>
        private PjField _drivingSlackFromStartTaskField;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public PjField DrivingSlackFromStartTaskField
        {
            get => _drivingSlackFromStartTaskField;
            set => SetProperty(ref _drivingSlackFromStartTaskField, value);
        }

        private bool _calculateDrivingSlackToEndTask;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public bool CalculateDrivingSlackToEndTask
        {
            get => _calculateDrivingSlackToEndTask;
            set => SetProperty(ref _calculateDrivingSlackToEndTask, value);
        }

        /// <summary>
        /// Defaults to Number11; the shower skips writing this slack when it is pjUnknown.
        /// </summary>
        private PjField _drivingSlackToEndTaskField;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public PjField DrivingSlackToEndTaskField
        {
            get => _drivingSlackToEndTaskField;
            set => SetProperty(ref _drivingSlackToEndTaskField, value);
        }

        /// <summary>
        /// Registry setup and load run before the PropertyChanged subscription, so assigning the
        /// loaded registry value does not reach DependencyPathToolSettings_PropertyChanged.
        /// </summary>
        public ConnectingPathSettings(IAldeTix ssiApp)
        {
            RegistryPath = ssiApp.BaseRegistryPath + "\\Default Settings\\Default Connecting Path Tool Settings";
            SetupRegistryLevelSettings();
            GetRegistryLevelSettings();
            PropertyChanged += DependencyPathToolSettings_PropertyChanged;
        }

        protected override void SetupRegistryLevelSettings()
        {
            // Supplies false as the default for the navigation flag.
            RegistryHelper.CreateRegistryKey(RegistryPath, ConnectingPathSetting.CP_AutomaticallyNavigateToPathAnalysisTab.ToString(), false);
        }

        protected override void GetRegistryLevelSettings()
        {
            AutomaticallyNavigateToPathAnalysisTab = RegistryHelper.GetRegistryKeyValue(RegistryPath, ConnectingPathSetting.CP_AutomaticallyNavigateToPathAnalysisTab.ToString(), false);
        }

        /// <summary>
        /// Returns the stored key for a property, for example nameof(OutputTable) gives
        /// "CP_OutputTable"; any property without a case, including one newly added to the class,
        /// yields null, so a new persisted setting needs a case here.
        /// </summary>
        protected override string GetSettingNameFromPropertyName(string propertyName)
        {
            switch (propertyName)
            {
                case nameof(DisplayOption):
                    return ConnectingPathSetting.CP_DisplayOption.ToString();
                case nameof(SeparateParallelPaths):
                    return ConnectingPathSetting.CP_SeparateParallelPaths.ToString();
                case nameof(CalculateDrivingSlackFromStartTask):
                    return ConnectingPathSetting.CP_CalcDrivingSlackFromStartTask.ToString();
                case nameof(DrivingSlackFromStartTaskField):
                    return ConnectingPathSetting.CP_DrivingSlackFromStartTaskField.ToString();
                case nameof(CalculateDrivingSlackToEndTask):
                    return ConnectingPathSetting.CP_CalcDrivingSlackToEndTask.ToString();
                case nameof(DrivingSlackToEndTaskField):
                    return ConnectingPathSetting.CP_DrivingSlackToEndTaskField.ToString();
                case nameof(TraceLogField):
                    return ConnectingPathSetting.CP_TraceLogField.ToString();
                case nameof(ClearPriorLogs):
                    return ConnectingPathSetting.CP_ClearPriorLogs.ToString();
                case nameof(ChangeOutputView):
                    return ConnectingPathSetting.CP_ChangeOutputView.ToString();
                case nameof(OutputView):
                    return ConnectingPathSetting.CP_OutputView.ToString();
                case nameof(ChangeOutputTable):
                    return ConnectingPathSetting.CP_ChangeOutputTable.ToString();
                case nameof(OutputTable):
                    return ConnectingPathSetting.CP_OutputTable.ToString();
                case nameof(AutomaticallyNavigateToPathAnalysisTab):
                    return ConnectingPathSetting.CP_AutomaticallyNavigateToPathAnalysisTab.ToString();
            }
            return null;
        }

        /// <summary>
        /// Creates the project-level custom properties in two groups, output display and logging.
        /// </summary>
        protected override void SetupProjectLevelSettings()
        {
            SetupOutputDisplayProjectLevelSettings();
            SetupLoggingOptions();
        }

        private void SetupOutputDisplayProjectLevelSettings()
        {
            // Defaults: waterfall display, parallel paths combined, and view and table left
            // unchanged; the stored view and table names start as whatever is current when setup
            // runs.
            Project.AddCustomProperty(ConnectingPathSetting.CP_DisplayOption.ToString(), TracePathDisplayOption.Waterfall);
            Project.AddCustomProperty(ConnectingPathSetting.CP_SeparateParallelPaths.ToString(), false);
            Project.AddCustomProperty(ConnectingPathSetting.CP_ChangeOutputView.ToString(), false);
            Project.AddCustomProperty(ConnectingPathSetting.CP_OutputView.ToString(), Project.CurrentView);
            Project.AddCustomProperty(ConnectingPathSetting.CP_ChangeOutputTable.ToString(), false);
            Project.AddCustomProperty(ConnectingPathSetting.CP_OutputTable.ToString(), Project.CurrentTable);
        }

        private void SetupLoggingOptions()
        {
            Project.AddCustomProperty(ConnectingPathSetting.CP_ClearPriorLogs.ToString(), false);
            Project.AddCustomProperty(ConnectingPathSetting.CP_CalcDrivingSlackFromStartTask.ToString(), false);
            // The two slack outputs default to different fields, Number10 from the start task and
            // Number11 to the end task, so enabling both does not make one overwrite the other.
            Project.AddCustomProperty(ConnectingPathSetting.CP_DrivingSlackFromStartTaskField.ToString(), PjField.pjTaskNumber10);
            Project.AddCustomProperty(ConnectingPathSetting.CP_CalcDrivingSlackToEndTask.ToString(), false);
            Project.AddCustomProperty(ConnectingPathSetting.CP_DrivingSlackToEndTaskField.ToString(), PjField.pjTaskNumber11);
            // The trace log field's default comes from GetLegacyTraceLogField in the base class.
            Project.AddCustomProperty(ConnectingPathSetting.CP_TraceLogField.ToString(), GetLegacyTraceLogField());
        }

        /// <summary>
        /// Loads every file-level option into its property; each call names a fallback for a
        /// missing entry, such as false for the flags and the current view and table for OutputView
        /// and OutputTable.
        /// </summary>
        protected override void GetProjectLevelSettings()
        {
            DisplayOption = Project.GetCustomProperty(ConnectingPathSetting.CP_DisplayOption.ToString(), TracePathDisplayOption.Waterfall);
            SeparateParallelPaths = Project.GetCustomProperty(ConnectingPathSetting.CP_SeparateParallelPaths.ToString(), false);
            
            ChangeOutputView = Project.GetCustomProperty(ConnectingPathSetting.CP_ChangeOutputView.ToString(), false);
            OutputView = Project.GetCustomProperty(ConnectingPathSetting.CP_OutputView.ToString(), Project.CurrentView);
            ChangeOutputTable = Project.GetCustomProperty(ConnectingPathSetting.CP_ChangeOutputTable.ToString(), false);
            OutputTable = Project.GetCustomProperty(ConnectingPathSetting.CP_OutputTable.ToString(), Project.CurrentTable);

            ClearPriorLogs = Project.GetCustomProperty(ConnectingPathSetting.CP_ClearPriorLogs.ToString(), false);
            CalculateDrivingSlackFromStartTask = Project.GetCustomProperty(ConnectingPathSetting.CP_CalcDrivingSlackFromStartTask.ToString(), false);
            DrivingSlackFromStartTaskField = Project.GetCustomProperty(ConnectingPathSetting.CP_DrivingSlackFromStartTaskField.ToString(), PjField.pjTaskNumber10);
            CalculateDrivingSlackToEndTask = Project.GetCustomProperty(ConnectingPathSetting.CP_CalcDrivingSlackToEndTask.ToString(), false);
            DrivingSlackToEndTaskField = Project.GetCustomProperty(ConnectingPathSetting.CP_DrivingSlackToEndTaskField.ToString(), PjField.pjTaskNumber11);
            TraceLogField = Project.GetCustomProperty(ConnectingPathSetting.CP_TraceLogField.ToString(), PjField.pjTaskNumber11);
        }
    }
}
