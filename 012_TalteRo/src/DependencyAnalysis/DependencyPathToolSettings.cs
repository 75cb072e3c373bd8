/*
 * Holds the settings shared by the dependency path tools and persists each change to the place its
 * SettingStorage attribute names. Every bindable property raises PropertyChanged through
 * SetProperty. The protected handler asks the derived class for the setting name, reads the
 * attribute by reflection, and writes the new value. It writes either to a custom property of the
 * current Project or to a value under RegistryPath. SetProject binds the instance to one project,
 * has the derived class set up and then load the project-level settings, and then raises
 * AfterProjectSet.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Reflection;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Newtonsoft.Json;
using Prism.Commands;
using Prism.Mvvm;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;

namespace TalteRo.DependencyAnalysis
{
    public abstract class DependencyPathToolSettings : BindableBase, IDisposable
    {
        /// <summary>
        /// Excluded from JSON serialization, as Project is; it names the registry key under which
        /// the change handler writes Registry-located settings.
        /// </summary>
        [JsonIgnore]
        public string RegistryPath { get; set; }

        TracePathDisplayOption _displayOption;
        /// <summary>
        /// FileProperties sends changes of this value to a custom property of Project, so while no
        /// project is set the change is not stored.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public TracePathDisplayOption DisplayOption
        {
            get { return _displayOption; }
            set { SetProperty(ref _displayOption, value); }
        }

        bool _changeOutputView;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public bool ChangeOutputView
        {
            get { return _changeOutputView; }
            set { SetProperty(ref _changeOutputView, value); }
        }

        string _outputView;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public string OutputView
        {
            get { return _outputView; }
            set { SetProperty(ref _outputView, value); }
        }

        bool _changeOutputTable;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public bool ChangeOutputTable
        {
            get { return _changeOutputTable; }
            set { SetProperty(ref _changeOutputTable, value); }
        }

        string _outputTable;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public string OutputTable
        {
            get { return _outputTable; }
            set { SetProperty(ref _outputTable, value); }
        }

        bool _separateParallelPaths;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public bool SeparateParallelPaths
        {
            get { return _separateParallelPaths; }
            set { SetProperty(ref _separateParallelPaths, value); }
        }

        bool _filterOutInactiveTasks;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public bool FilterOutInactiveTasks
        {
            get { return _filterOutInactiveTasks; }
            set { SetProperty(ref _filterOutInactiveTasks, value); }
        }

        bool _clearPriorLogs;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public bool ClearPriorLogs
        {
            get { return _clearPriorLogs; }
            set { SetProperty(ref _clearPriorLogs, value); }
        }

        bool _automaticallyNavigateToPathAnalysisTab;
        /// <summary>
        /// The only setting in this class stored in the registry, so its value is kept under
        /// RegistryPath and does not depend on which project is set.
        /// </summary>
        [SettingStorage(SettingStorageLocation.Registry)]
        public bool AutomaticallyNavigateToPathAnalysisTab
        {
            get { return _automaticallyNavigateToPathAnalysisTab; }
            set { SetProperty(ref _automaticallyNavigateToPathAnalysisTab, value); }
        }

        PjField _traceLogField;
        [SettingStorage(SettingStorageLocation.FileProperties)]
        public PjField TraceLogField
        {
            get { return _traceLogField; }
            set { SetProperty(ref _traceLogField, value); }
        }


        /// <summary>
        /// The <see cref="MSProjectUtilities.MSPProjectExtensions.SetCustomProperty(Project, string, object, PjCustomPropertyType)"/> sets the custom property at the project level.
        /// Since we use this to store settings at the project level,
        /// we don't want to care about what project they are.
        /// We only have one project that these values may come from.
        /// </summary>
        [JsonIgnore]
        public Project Project { get; protected set; }

        public event EventHandler AfterProjectSet;

        protected abstract void SetupRegistryLevelSettings();
        protected abstract void GetRegistryLevelSettings();
        protected abstract string GetSettingNameFromPropertyName(string propertyName);
        protected abstract void SetupProjectLevelSettings();
        protected abstract void GetProjectLevelSettings();

        /// <summary>
        /// Derived classes supply the map from property name to setting name. A null or whitespace
        /// result marks a property as not stored, and a property without SettingStorageAttribute is
        /// skipped as well.
        /// </summary>
        protected void DependencyPathToolSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            string settingName = GetSettingNameFromPropertyName(e.PropertyName);

            if (string.IsNullOrWhiteSpace(settingName))
                return;

            PropertyInfo pi = GetType().GetProperty(e.PropertyName);
            SettingStorageAttribute attrbute = pi.GetCustomAttribute<SettingStorageAttribute>();

            if (attrbute == null)
            {
                return;
            }

            object value = pi.GetValue(this);

            if (attrbute.Location == SettingStorageLocation.FileProperties)
            {
                // File-level settings are silently dropped until SetProject has supplied a
                // project.
                if (Project == null)
                    return;
                Project prg = Project;
                prg.SetCustomProperty(settingName.ToString(), value);
            }

            if (attrbute.Location == SettingStorageLocation.Registry)
            {
                RegistryHelper.SaveRegistryKeyValue(RegistryPath, settingName.ToString(), value);
            }
        }

        /// <summary>
        /// Passing the same project again returns at once, so settings are not reloaded and
        /// AfterProjectSet is not raised twice. Otherwise setup runs before the load, and both see
        /// the new Project.
        /// </summary>
        public void SetProject(Project prj)
        {
            if (Project == prj)
                return;

            Project = prj;
            SetupProjectLevelSettings();
            GetProjectLevelSettings();
            OnAfterProjectSet();
        }

        /// <summary>
        /// Reads the older TraceTextLog custom property, which holds a field constant as text. For
        /// example, "0" or non-numeric text yields pjTaskText10. A nonzero constant is kept only if
        /// it names a Text field; any other field also falls back to pjTaskText10. Expects Project
        /// to be set, because the application is reached through it.
        /// </summary>
        protected PjField GetLegacyTraceLogField()
        {
            string storedValue = MSPProjectExtensions.GetCustomProperty<string>(Project, "TraceTextLog", "0");
            PjField bindTraceLogField = PjField.pjTaskText10;
            int fieldConstant;

            if (int.TryParse(storedValue, out fieldConstant) && fieldConstant != 0)
            {
                IMSPField f = MSPField.FromFieldConstant((PjField)fieldConstant, Project.GetApplication());
                if (f.DataType == MSPFieldDataType.Text)
                {
                    bindTraceLogField = f.FieldConstant;
                }
            }

            return bindTraceLogField;
        }

        private void OnAfterProjectSet()
        {
            // Handlers receive null as the event arguments, not EventArgs.Empty.
            AfterProjectSet?.Invoke(this, null);
        }



        /// <summary>
        /// Only drops the Project reference. After this, file-level changes are no longer written,
        /// and SetProject(null) returns early.
        /// </summary>
        public virtual void Dispose()
        {
            Project = null;
        }
    }
}
