/*
 * Keeps the trace tool options, saved per user under a registry key and per project as custom
 * properties of the active Project file. The full constructor runs in a fixed order: it rewrites
 * old near-path values in the registry, writes defaults, fills the option and field lists, reads
 * the saved values back, and only then calls HookupEvents. After that, property changes are
 * written back to the registry or the project. Window activation and enterprise field changes
 * rebuild the log field lists and select the saved fields again. GetSimpleTraceSettings builds a
 * detached instance with fixed values that touches neither store.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Newtonsoft.Json;
using CyraVik.Common;
using CyraVik.Common.Events;
using CyraVik.Common.Registry;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.Linq;

namespace TalteRo.DependencyAnalysis
{
    public partial class TraceToolsSettings : Prism.Mvvm.BindableBase, ITraceToolsSettings, IDisposable, IHasEvents
    {
        private readonly IAldeTix _elvaZaApp;
        private readonly MSProjectUtilities.ProjectServer.IProjectServerHelper _projServerHelper;
        /// <summary>
        /// Registry key that holds every user-level setting; built once in the constructor from the
        /// application's base registry path.
        /// </summary>
        private string _regPath;
        /// <summary>
        /// The Project application used to read and write custom properties on whichever project is
        /// active; ActiveProject may be null, which the project-level methods check first.
        /// </summary>
        private readonly Microsoft.Office.Interop.MSProject.Application _prjApp;
        private Microsoft.Office.Interop.MSProject._EProjectApp2_Event _projEvents;
        private PathDirection _tracePathOption;
        private TracePathDisplayOption _displayOption;
        private bool _ignoreConstraints;
        private bool _separateParallelPaths;
        private double _pathSlackToleranceValue;
        private ObservableCollection<double> _drivingSlackToleranceValues;
        private ObservableCollection<double> _nearPathSlackToleranceValues;
        private bool _clearPriorLogs;
        private bool _excludeCompletedTasks;
        private bool _getAllDependencies;
        /// <summary>
        /// Near-path settings are stored in the registry as one JSON string each, not as separate
        /// values.
        /// </summary>
        private NearDrivingPathSettings _secondaryPathSettings;
        private NearDrivingPathSettings _tertiaryPathSettings;


        public bool EventsHookedUp { get; private set; }

        #region Trace Tool Settings Properties

        public PathDirection TracePathOption
        {
            get { return _tracePathOption; }
            set { SetProperty(ref _tracePathOption, value); }
        }

        public TracePathDisplayOption DisplayOption
        {
            get { return _displayOption; }
            set { SetProperty(ref _displayOption, value); }
        }

        public bool IgnoreConstraints
        {
            get { return _ignoreConstraints; }
            set { SetProperty(ref _ignoreConstraints, value); }
        }

        public bool SeparateParallelPaths
        {
            get { return _separateParallelPaths; }
            set { SetProperty(ref _separateParallelPaths, value); }
        }


        public double PathSlackToleranceValue
        {
            get { return _pathSlackToleranceValue; }
            set { SetProperty(ref _pathSlackToleranceValue, value); }
        }

        public ObservableCollection<double> DrivingSlackToleranceValues
        {
            get { return _drivingSlackToleranceValues; }
            set { SetProperty(ref _drivingSlackToleranceValues, value); }
        }

        public ObservableCollection<double> NearPathSlackToleranceValues
        {
            get { return _nearPathSlackToleranceValues; }
            set { SetProperty(ref _nearPathSlackToleranceValues, value); }
        }

        public ObservableCollection<MSProjectUtilities.Fields.IMSPField> DrivingSlackLogFields
        {
            get { return _drivingSlackLogFields; }
            set { SetProperty(ref _drivingSlackLogFields, value); }
        }


        /// <summary>
        /// Gets whether the user is currently logging driving slack to the DrivingSlackLogField
        /// </summary>
        public bool IsLoggingDrivingSlack
        {
            get { return GetIsLoggingDrivingSlack(); }
        }

        /// <summary>
        /// Gets whether the TraceLogField is a Text Field - used to determine whether separate parallel paths are logged to subsequent UIs
        /// </summary>
        public bool IsTraceLogFieldTextField
        {
            get { return GetIsTraceLogFieldTextField(); }
        }

        public ObservableCollection<MSProjectUtilities.Fields.IMSPField> TraceLogFields
        {
            get { return _traceLogFields; }
            set { SetProperty(ref _traceLogFields, value); }
        }

        public MSProjectUtilities.Fields.IMSPField DrivingSlackLogField
        {
            get { return _drivingSlackLogField; }
            set { SetProperty(ref _drivingSlackLogField, value); }
        }

        public MSProjectUtilities.Fields.IMSPField TraceLogField
        {
            get { return _traceLogField; }
            set { SetProperty(ref _traceLogField, value); }
        }

        public bool ClearPriorLogs
        {
            get { return _clearPriorLogs; }
            set { SetProperty(ref _clearPriorLogs, value); }
        }

        public bool ExcludeCompletedTasks
        {
            get { return _excludeCompletedTasks; }
            set { SetProperty(ref _excludeCompletedTasks, value); }
        }

        public bool GetAllDependencies
        {
            get { return _getAllDependencies; }
            set { SetProperty(ref _getAllDependencies, value); }
        }

        public NearDrivingPathSettings SecondaryPathSettings
        {
            get { return _secondaryPathSettings; }
            set { SetProperty(ref _secondaryPathSettings, value); }
        }

        public NearDrivingPathSettings TertiaryPathSettings
        {
            get { return _tertiaryPathSettings; }
            set { SetProperty(ref _tertiaryPathSettings, value); }
        }
        #endregion

        /// <summary>
        /// Gets or Sets the last UID Trace Tools ran against (either Dependency Path / Trace)
        /// </summary>
        public int LastRanTaskUID { get; set; }

        /// <summary>
        /// Gets or sets whether Trace Tools have been run before in the current project
        /// </summary>
        public bool HasUsedTraceTools { get; set; }


        #region Constructors
        /// <summary>
        /// Leaves every collection empty and touches neither the registry nor a project, so the
        /// helper fields stay unset; it is used by GetSimpleTraceSettings.
        /// </summary>
        public TraceToolsSettings()
        {
            _drivingSlackToleranceValues = new ObservableCollection<double>();
            _nearPathSlackToleranceValues = new ObservableCollection<double>();
            _drivingSlackLogFields = new ObservableCollection<MSProjectUtilities.Fields.IMSPField>();
            _traceLogFields = new ObservableCollection<MSProjectUtilities.Fields.IMSPField>();
        }

        public TraceToolsSettings(IAldeTix ElvaZaApp, IMSPHelper mspHelper)
        {
            _drivingSlackToleranceValues = new ObservableCollection<double>();
            _nearPathSlackToleranceValues = new ObservableCollection<double>();
            _drivingSlackLogFields = new ObservableCollection<MSProjectUtilities.Fields.IMSPField>();
            _traceLogFields = new ObservableCollection<MSProjectUtilities.Fields.IMSPField>();

            EventsHookedUp = false;

            _elvaZaApp = ElvaZaApp;
            _projServerHelper = mspHelper.ProjectServer;
            _fieldHelper = mspHelper.Fields;
            _prjApp = mspHelper.Application;

            // FixOldRegistryValues needs this path, so it must be set first.
            _regPath = $@"{_elvaZaApp.BaseRegistryPath}\Default Settings\Default Trace Tools Settings";

            // Runs before the defaults are written and read, so any old-format near-path JSON is
            // rewritten before GetSettings deserializes it.
            FixOldRegistryValues();

            SetupSettings();

            // The log field lists must be filled before GetSettings, because
            // GetProjectLevelSettings picks the selected fields by searching these lists.
            LoadObservableCollections();

            GetSettings();

            // Called last, after every setting has been loaded.
            HookupEvents();
        }
        #endregion

        #region EventHandlers

        /// <summary>
        /// Enterprise custom fields can appear or vanish, so the candidate lists are rebuilt and
        /// the saved selections are looked up again in the new lists.
        /// </summary>
        private void _projServerHelper_EnterpriseFieldsChanged(object sender, EventArgs e)
        {
            LoadLogFields();
            GetProjectLevelSettings();
        }
        private void PathSlackToleranceMinutes_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            string s = JsonConvert.SerializeObject(PathSlackToleranceValue);
            RegistryHelper.CreateRegistryKey(_regPath, TraceToolsSetting.PathSlackToleranceValue.ToString(), s);
        }
        /// <summary>
        /// Turning the secondary path off also turns the tertiary path off. The trace log field
        /// list is then reloaded, because it shrinks to text fields while any near path is
        /// requested.
        /// </summary>
        private void SecondaryPathSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            string s = JsonConvert.SerializeObject(SecondaryPathSettings);
            RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.SecondaryPathSettings.ToString(), s);

            if (SecondaryPathSettings.GetPath == false) { TertiaryPathSettings.GetPath = false; }

            LoadTraceLogField();
            GetProjectLevelSettings();
        }
        private void TertiaryPathSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            string s = JsonConvert.SerializeObject(TertiaryPathSettings);
            RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.TertiaryPathSettings.ToString(), s);
        }
        /// <summary>
        /// Runs when another window is activated, which can switch the active project. It refreshes
        /// custom fields, checks that project for a saved trace log, adds the project properties
        /// and reselects the log fields.
        /// </summary>
        private void ProjEvents_WindowActivate(Window activatedWindow)
        {
            _fieldHelper.RefreshCustomFields();
            HasUsedTraceTools = CheckIfUserHasUsedTraceTools();
            SetupProjectLevelSettings();

            LoadLogFields();
            GetProjectLevelSettings();
        }
        /// <summary>
        /// Dispatches on the changed property name. Most branches write the new value under the
        /// matching registry key; the two log fields are saved as custom properties of the active
        /// project instead.
        /// </summary>
        private void TraceToolsSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "TracePathOption")
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.TracePathOption.ToString(), TracePathOption);

            if (e.PropertyName == "DisplayOption")
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.DisplayOption.ToString(), DisplayOption);

            if (e.PropertyName == "IgnoreConstraints")
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.IgnoreConstraints.ToString(), IgnoreConstraints);

            // The allowed trace log fields depend on this flag, so the list is rebuilt and the
            // saved selection is looked up again.
            if (e.PropertyName == "SeparateParallelPaths")
            {
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.SeparateParallelPaths.ToString(), SeparateParallelPaths);
                LoadTraceLogField();
                GetProjectLevelSettings();
            }

            if (e.PropertyName == "PathSlackToleranceValue")
            {
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.PathSlackToleranceValue.ToString(), PathSlackToleranceValue);
            }

            if (e.PropertyName == "PathSlackToleranceValue")
                SetSlackToleranceRegistrySetting();

            if (e.PropertyName == "ExcludeCompletedTasks")
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.ExcludeCompletedTasks.ToString(), ExcludeCompletedTasks);

            if (e.PropertyName == "GetAllDependencies")
            {
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.GetAllDependencies.ToString(), GetAllDependencies);
                // Getting all dependencies excludes the secondary near path, so its GetPath is
                // forced off.
                if (GetAllDependencies == true) { SecondaryPathSettings.GetPath = false; }
            }

            if (e.PropertyName == "TraceLogField")
            {
                // A null selection is not written, so clearing the field keeps the last saved
                // project value. The field's integer constant is stored as text.
                if (TraceLogField != null)
                    _prjApp.ActiveProject.SetCustomProperty("TraceTextLog", ((int)TraceLogField.FieldConstant).ToString());
            }

            if (e.PropertyName == "DrivingSlackLogField")
            {
                if (DrivingSlackLogField != null)
                    _prjApp.ActiveProject.SetCustomProperty("BRASATECDrivingSlack", ((int)DrivingSlackLogField.FieldConstant).ToString());
            }
            if (e.PropertyName == "ClearPriorLogs")
                RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.ClearPriorLogs.ToString(), ClearPriorLogs);

        }
        #endregion

        #region GetSettings

        /// <summary>
        /// Registry values come first; the project-level lookup then picks the log fields from the
        /// lists already loaded.
        /// </summary>
        private void GetSettings()
        {
            GetRegistryLevelSettings();
            GetProjectLevelSettings();
        }

        private void GetRegistryLevelSettings()
        {
            // Enums are stored as integers, so the default 0 is cast to the first value of each
            // enum.
            TracePathOption = (PathDirection)RegistryHelper.GetRegistryKeyValue(_regPath,
                                                       TraceToolsSetting.TracePathOption.ToString(), 0);

            DisplayOption = (TracePathDisplayOption)RegistryHelper.GetRegistryKeyValue(_regPath, TraceToolsSetting.DisplayOption.ToString(), 0);

            IgnoreConstraints = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.IgnoreConstraints.ToString(), false);
            SeparateParallelPaths = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.SeparateParallelPaths.ToString(), false);
            PathSlackToleranceValue = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.PathSlackToleranceValue.ToString(), 0d);
            ClearPriorLogs = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.ClearPriorLogs.ToString(), false);
            // ExcludeCompletedTasks is the only setting whose fallback is true.
            ExcludeCompletedTasks = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.ExcludeCompletedTasks.ToString(), true);
            GetAllDependencies = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.GetAllDependencies.ToString(), false);

            GetNearDrivingPathRegistrySettings();
        }

        private void GetNearDrivingPathRegistrySettings()
        {
            // Each near-path setting is stored as a JSON string, and the deserialized object
            // replaces the defaults that SetupNearDrivingPathRegistrySettings assigned earlier.
            string secondaryPath = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.SecondaryPathSettings.ToString(), string.Empty);

            SecondaryPathSettings = JsonConvert.DeserializeObject<NearDrivingPathSettings>(secondaryPath);

            string tertiaryPath = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                     TraceToolsSetting.TertiaryPathSettings.ToString(), string.Empty);

            TertiaryPathSettings = JsonConvert.DeserializeObject<NearDrivingPathSettings>(tertiaryPath);
        }

        /// <summary>
        /// Does nothing when no project is open. Each custom property may hold a field constant
        /// written as digits or a field name, so both forms are accepted.
        /// </summary>
        private void GetProjectLevelSettings()
        {
            if (_prjApp.ActiveProject != null)
            {
                var drivingSlackLogFieldEnum = _prjApp.ActiveProject.GetCustomProperty("BRASATECDrivingSlack", 0.ToString());
                PjField test;

                try
                {
                    int IntdrivingSlackLogFieldEnum;
                    // A digit string is cast straight to PjField. Any other text is treated as a
                    // field name and resolved through FieldNameToFieldConstant2, which throws for
                    // an unknown name and so reaches the catch.
                    if (int.TryParse(drivingSlackLogFieldEnum, out IntdrivingSlackLogFieldEnum))
                        test =(PjField)IntdrivingSlackLogFieldEnum;
                    else
                        test = _prjApp.Application.FieldNameToFieldConstant2(drivingSlackLogFieldEnum, PjFieldType.pjTask);
                    // FirstOrDefault gives null when the resolved field is not among the loaded
                    // fields.
                    DrivingSlackLogField = DrivingSlackLogFields.Where(f => f.FieldConstant == test).FirstOrDefault();
                }
                catch (Exception)
                {
                    // On failure the selection falls back to the none entry, whose IsNull is true,
                    // so IsLoggingDrivingSlack becomes false.
                    DrivingSlackLogField = DrivingSlackLogFields.Where(f => f.IsNull == true).LastOrDefault();
                }

                var TracePath = _prjApp.ActiveProject.GetCustomProperty("TraceTextLog", 188743750.ToString()); ;

                try
                {
                    int k;
                    if (int.TryParse(TracePath, out k))
                        test = (PjField)k;
                    else
                        test = _prjApp.Application.FieldNameToFieldConstant2(TracePath, PjFieldType.pjTask);
                    // Resolved the same way as the driving slack field above.
                    TraceLogField = TraceLogFields.Where(f => f.FieldConstant == test).FirstOrDefault();
                }
                catch (Exception)
                {
                    // An unreadable saved trace field is treated as no prior use, and the Text10
                    // task field is selected if it is in the list.
                    HasUsedTraceTools = false;
                    TraceLogField = TraceLogFields.Where(f => f.FieldConstant == PjField.pjTaskText10).FirstOrDefault();
                }
            }
        }

        /// <summary>
        /// New near-path settings start switched off, with NextClosestPath and an additional slack
        /// tolerance of 5. They receive the registry path through their constructor.
        /// </summary>
        private NearDrivingPathSettings GetNewNearDrivingPathRegistrySettings()
        {
            NearDrivingPathSettings newNearDrivingPathSettings = new NearDrivingPathSettings(_regPath)
            {
                GetPath = false,
                PathOption = NearDrivingPathOption.NextClosestPath,
                AdditionalSlackToleranceValue = (double)5,
            };

            return newNearDrivingPathSettings;
        }
        private void FixOldRegistryValues()
        {
            //fixes the name of the secondary and tertiary path settings
            RegistryHelper.DeleteRegistryKey(_regPath, "PathSlackToleranceMinutes");

            UpdateOldRegistryValues("SecondaryPathSettings");
            UpdateOldRegistryValues("TertiaryPathSettings");
        }

        /// <summary>
        /// Rewrites a stored near-path JSON string that still uses the old tolerance property name.
        /// Strings without that name, and empty ones, are left alone.
        /// </summary>
        private void UpdateOldRegistryValues(string keyName)
        {
            var s = RegistryHelper.GetRegistryKeyValue(_regPath, keyName, string.Empty);
            if (!string.IsNullOrWhiteSpace(s) &&
                s.Contains("SlackToleranceMinutes"))
            {
                // The number after the last colon is read without the final two characters. Values
                // of 480 or more are divided by 480, so 960 becomes 2 while 5 stays 5.
                int index = s.LastIndexOf(":") + 1;
                // InvariantCulture keeps the decimal point the same whatever the user's regional
                // settings are.
                double currentValue = double.Parse(s.Substring(index, s.Length - index - 2), CultureInfo.InvariantCulture);
                if (currentValue >= 480)
                    currentValue /= 480;

                s = s.Replace("SlackToleranceMinutes", "AdditionalSlackToleranceValue");
                // Everything from the last opening brace is cut off and replaced by the number and
                // a closing brace. For example, text ending in :{"SlackToleranceMinutes":960}}
                // ends in :2} after the rewrite.
                index = s.LastIndexOf("{");
                s = s.Remove(index, s.Length - index);
                s = s + currentValue.ToString(CultureInfo.InvariantCulture) + "}";

                RegistryHelper.SaveRegistryKeyValue(_regPath, keyName, s);
            }

        }
        #endregion

        #region SetupSettings

        /// <summary>
        /// HasUsedTraceTools is checked before SetupProjectLevelSettings adds the trace log
        /// property, so a project that never stored one still reads as unused.
        /// </summary>
        private void SetupSettings()
        {
            SetupRegistryLevelSettings();
            HasUsedTraceTools = CheckIfUserHasUsedTraceTools();
            SetupProjectLevelSettings();
        }

        /// <summary>
        /// Creates the key path and default values: Predecessors, Waterfall, exclude completed
        /// tasks on, and all other options off or zero.
        /// </summary>
        private void SetupRegistryLevelSettings()
        {
            RegistryHelper.CreateRegistryPath(_regPath);
            RegistryHelper.CreateRegistryKey(_regPath,
                                              TraceToolsSetting.TracePathOption.ToString(), PathDirection.Predecessors);
            RegistryHelper.CreateRegistryKey(_regPath,
                                              TraceToolsSetting.DisplayOption.ToString(), TracePathDisplayOption.Waterfall);
            RegistryHelper.CreateRegistryKey(_regPath,
                                              TraceToolsSetting.IgnoreConstraints.ToString(), false);
            RegistryHelper.CreateRegistryKey(_regPath,
                                              TraceToolsSetting.SeparateParallelPaths.ToString(), false);
            RegistryHelper.CreateRegistryKey(_regPath,
                                              TraceToolsSetting.PathSlackToleranceValue.ToString(), 0);
            RegistryHelper.CreateRegistryKey(_regPath,
                                             TraceToolsSetting.ClearPriorLogs.ToString(), false);
            RegistryHelper.CreateRegistryKey(_regPath,
                                             TraceToolsSetting.ExcludeCompletedTasks.ToString(), true);
            RegistryHelper.CreateRegistryKey(_regPath,
                                             TraceToolsSetting.GetAllDependencies.ToString(), false);

            SetupNearDrivingPathRegistrySettings();
        }


        /// <summary>
        /// Adds the two project custom properties with their default values. Without an active
        /// project it does nothing.
        /// </summary>
        private void SetupProjectLevelSettings()
        {
            if (_prjApp.ActiveProject != null)
            {
                _prjApp.ActiveProject.AddCustomProperty("BRASATECDrivingSlack", 0.ToString());
                _prjApp.ActiveProject.AddCustomProperty("TraceTextLog", 188743750.ToString());
            }
        }

        /// <summary>
        /// Writes the tolerance as its JSON text rather than as a registry number.
        /// </summary>
        private void SetSlackToleranceRegistrySetting()
        {
            string s = JsonConvert.SerializeObject(PathSlackToleranceValue);
            RegistryHelper.SaveRegistryKeyValue(_regPath, TraceToolsSetting.PathSlackToleranceValue.ToString(), s);
        }


        /// <summary>
        /// Assigns fresh default near-path objects to both properties and writes their JSON as the
        /// default registry values. GetNearDrivingPathRegistrySettings later replaces them with
        /// what is stored.
        /// </summary>
        private void SetupNearDrivingPathRegistrySettings()
        {
            SecondaryPathSettings = GetNewNearDrivingPathRegistrySettings();

            string secondaryPath = JsonConvert.SerializeObject(SecondaryPathSettings);

            RegistryHelper.CreateRegistryKey(_regPath,
                            TraceToolsSetting.SecondaryPathSettings.ToString(), secondaryPath);

            TertiaryPathSettings = GetNewNearDrivingPathRegistrySettings();

            string tertiaryPath = JsonConvert.SerializeObject(TertiaryPathSettings);

            RegistryHelper.CreateRegistryKey(_regPath,
                                TraceToolsSetting.TertiaryPathSettings.ToString(), tertiaryPath);
        }

        #endregion

        #region Reload Log Fields

        /// <summary>
        /// Public entry point for rebuilding the field lists and reselecting the saved log fields;
        /// the lists must be filled before the lookup.
        /// </summary>
        public void ReloadLogFields()
        {
            LoadLogFields();
            GetProjectLevelSettings();
        }

        private void LoadObservableCollections()
        {
            LoadDrivingSlackToleranceCollections();
            LoadLogFields();
        }

        /// <summary>
        /// Fills the drop-down values. The driving list gets 0, then 0.1 through 0.9, then 0.99,
        /// then 1 through 99, which makes 110 entries. The near-path list gets only 1 through 99,
        /// which makes 99 entries.
        /// </summary>
        private void LoadDrivingSlackToleranceCollections()
        {
            for (int i = 0; i < 100; i++)
            {
                DrivingSlackToleranceValues.Add(i);
                if (i == 0)
                {
                    // Steps in decimal, so each value is exact (0.3, not the 0.30000000000000004
                    // that repeated double addition gives) before it is converted to double.
                    for (decimal j = .1M; j < 1M; j += .1M)
                        DrivingSlackToleranceValues.Add((double)j);

                    DrivingSlackToleranceValues.Add(.99);
                }

                if (i>0)
                    NearPathSlackToleranceValues.Add(i);
            }
        }


        private void LoadLogFields()
        {
            LoadDrivingSlackLogField();
            LoadTraceLogField();
        }

        /// <summary>
        /// The none entry is added first, followed by all task number fields and then all task text
        /// fields. Nothing changes when no project is open.
        /// </summary>
        private void LoadDrivingSlackLogField()
        {
            if (_prjApp.ActiveProject != null)
            {
                DrivingSlackLogFields.Clear();
                DrivingSlackLogFields.Add(MSPField.NoneField());
                _fieldHelper.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjTask).ForEach(f => DrivingSlackLogFields.Add(f));
                _fieldHelper.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask).ForEach(f => DrivingSlackLogFields.Add(f));
            }
        }

        /// <summary>
        /// Gets log fields depending on whether the user is tracing parallel paths separately or is getting
        /// near driving paths.
        /// </summary>
        private void LoadTraceLogField()
        {
            if (_prjApp.ActiveProject != null)
            {
                TraceLogFields.Clear();
                _fieldHelper.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask).ForEach(f => TraceLogFields.Add(f));
                // Separate parallel paths or either near path allow only text fields. If the saved
                // trace field's enum name lacks "text", for example pjTaskNumber1, the project
                // property is reset to Text10.
                if (SeparateParallelPaths || SecondaryPathSettings.GetPath || TertiaryPathSettings.GetPath)
                {
                    PjField test = GetLogFieldFromSavedSettings("TraceTextLog", PjField.pjTaskText10);

                    if (test.ToString().IndexOf("text", StringComparison.OrdinalIgnoreCase) < 0)
                        _prjApp.ActiveProject.SetCustomProperty("TraceTextLog", PjField.pjTaskText10);
                }
                else
                {
                    // Otherwise number fields are offered after the text fields.
                    _fieldHelper.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjTask).ForEach(f => TraceLogFields.Add(f));
                }
            }
        }

        /// <summary>
        /// Returns the field saved in the named project property, read as digits or as a field
        /// name. It falls back to defaultField when the name cannot be resolved, and requires an
        /// active project.
        /// </summary>
        private PjField GetLogFieldFromSavedSettings(string logField, PjField defaultField)
        {
            var logFieldEnum = _prjApp.ActiveProject.GetCustomProperty(logField, ((int)defaultField).ToString());
            PjField test;

            try
            {
                int k;
                if (int.TryParse(logFieldEnum, out k))
                    test = (PjField)k;
                else
                    test = _prjApp.Application.FieldNameToFieldConstant2(logFieldEnum, PjFieldType.pjTask);
            }
            catch (Exception)
            {
                test = defaultField;
            }

            return test;
        }

        /// <summary>
        /// Checks the active project for the TraceTextLog field and if it does not exist exists the Trace Tools
        /// haven't been run before by the user
        /// </summary>
        /// <returns>If the log field exists, returns true, otherwise returns false.</returns>
        private bool CheckIfUserHasUsedTraceTools()
        {
            bool returnVal;
            if (_prjApp.ActiveProject != null)
            {
                // The empty fallback lets an absent or empty property return false before any
                // parsing is tried.
                var logFieldEnum = _prjApp.ActiveProject.GetCustomProperty("TraceTextLog", string.Empty);
                if (logFieldEnum == string.Empty)
                    return false;


                // Returns true when the saved value parses as an integer or resolves as a field
                // name. It returns false when resolution throws.
                string TracePath = _prjApp.ActiveProject.GetCustomProperty("TraceTextLog", 188743750.ToString());

                try
                {
                    int k;
                    PjField test;
                    if (int.TryParse(TracePath, out k))
                        test = (PjField)k;
                    else
                        test = _prjApp.Application.FieldNameToFieldConstant2(TracePath, PjFieldType.pjTask);
                    returnVal =  true;
                }
                catch (Exception)
                {
                    returnVal = false;
                }

            }
            else
                returnVal = false;

            return returnVal;
        }
        #endregion

        /// <summary>
        /// The none entry counts as not logging, as does no selection.
        /// </summary>
        private bool GetIsLoggingDrivingSlack()
        {
            if (DrivingSlackLogField != null && !DrivingSlackLogField.IsNull)
                return true;

            return false;
        }

        private bool GetIsTraceLogFieldTextField()
        {
            if (TraceLogField != null && TraceLogField.DataType == MSPFieldDataType.Text)
                return true;

            return false;
        }

        /// <summary>
        /// Dispose only undoes the event hookup done by the full constructor.
        /// </summary>
        public void Dispose()
        {
            UnhookEvents();
        }

        /// <summary>
        /// Builds a detached instance through the parameterless constructor, so nothing is read
        /// from or written to the registry or a project. It traces predecessors, excludes completed
        /// tasks, uses zero slack tolerance and turns every other option off. DisplayOption keeps
        /// its enum default.
        /// </summary>
        public static ITraceToolsSettings GetSimpleTraceSettings()
        {
            TraceToolsSettings newTraceToolsSettings = new TraceToolsSettings();
            newTraceToolsSettings.GetAllDependencies = false;
            newTraceToolsSettings.IgnoreConstraints = false;
            newTraceToolsSettings.SeparateParallelPaths = false;
            newTraceToolsSettings.ExcludeCompletedTasks = true;
            newTraceToolsSettings.PathSlackToleranceValue = (double)0;
            newTraceToolsSettings.TracePathOption = PathDirection.Predecessors;
            newTraceToolsSettings.SecondaryPathSettings = new NearDrivingPathSettings();
            newTraceToolsSettings.SecondaryPathSettings.GetPath = false;
            newTraceToolsSettings.TertiaryPathSettings = new NearDrivingPathSettings();
            newTraceToolsSettings.TertiaryPathSettings.GetPath = false;

            return newTraceToolsSettings;
        }
    }

}
