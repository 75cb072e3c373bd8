/*
 * Holds the import-mode change-tracking options for a project and keeps them in the project's
 * custom properties. Each option has a backing field, and its setter goes through SetProperty.
 * SetupProjectLevelSettings registers default values, GetProjectLevelSettings reads the stored
 * values into the properties, and SaveProjectLevelSettings writes the properties back. Each of the
 * three calls its base version first, so the shared tracking settings are handled in the same
 * pass. Every option is stored under the string form of its enum member name.
 */
namespace TalteRo.ChangeTracking
{
    using System.Collections.Generic;
    using Microsoft.Office.Interop.MSProject;
    using MSProjectUtilities;
    using TalteRo.ChangeTracking.Assignments;
    using TalteRo.ChangeTracking.Tasks;
    using CyraVik.Common;

    public class ChangeImporterSettings : ChangeTrackingSettings
    {
        /// <summary>
        /// Starts as a fresh settings object, so the property is not null before the project's
        /// settings are read.
        /// </summary>
        private ChangedTaskImportSettings _changedTaskImportOptions = new ChangedTaskImportSettings();
        public ChangedTaskImportSettings ChangedTaskImportOptions
        {
            get
            {
                return this._changedTaskImportOptions;
            }
            set
            {
                this.SetProperty(ref this._changedTaskImportOptions, value, nameof(this.ChangedTaskImportOptions));
            }
        }
        private AddedTaskImportSettings _addedTaskImportOptions = new AddedTaskImportSettings();
        public AddedTaskImportSettings AddedTaskImportOptions
        {
            get
            {
                return this._addedTaskImportOptions;
            }
            set
            {
                this.SetProperty(ref this._addedTaskImportOptions, value, nameof(this.AddedTaskImportOptions));
            }
        }
        /// <summary>
        /// In memory these flags start false, although setup and reading both use true as the
        /// default. They only become true once GetProjectLevelSettings runs or a caller sets them.
        /// </summary>
        private bool _acceptDeletedTasks;
        public bool AcceptDeletedTasks
        {
            get
            {
                return this._acceptDeletedTasks;
            }
            set
            {
                this.SetProperty(ref this._acceptDeletedTasks, value, nameof(this.AcceptDeletedTasks));
            }
        }
        /// <summary>
        /// The three plan flags are separate switches under separate keys. They are read and saved
        /// independently of each other.
        /// </summary>
        private bool _acceptSetBaselinePlans;
        public bool AcceptSetBaselinePlans
        {
            get
            {
                return this._acceptSetBaselinePlans;
            }
            set
            {
                this.SetProperty(ref this._acceptSetBaselinePlans, value, nameof(this.AcceptSetBaselinePlans));
            }
        }
        private bool _acceptSetInterimPlans;
        public bool AcceptSetInterimPlans
        {
            get
            {
                return this._acceptSetInterimPlans;
            }
            set
            {
                this.SetProperty(ref this._acceptSetInterimPlans, value, nameof(this.AcceptSetInterimPlans));
            }
        }
        private bool _acceptClearedInterimPlans;
        public bool AcceptClearedInterimPlans
        {
            get
            {
                return this._acceptClearedInterimPlans;
            }
            set
            {
                this.SetProperty(ref this._acceptClearedInterimPlans, value, nameof(this.AcceptClearedInterimPlans));
            }
        }
        /// <summary>
        /// Replacing the whole map goes through SetProperty. Adding or removing entries on the
        /// returned dictionary changes it in place and never calls the setter.
        /// </summary>
        private Dictionary<int, int> _taskfieldMapDictionary = new Dictionary<int, int>();
        public Dictionary<int, int> TaskFieldMapDictionary
        {
            get { return this._taskfieldMapDictionary;}
            set
            {
                this.SetProperty(ref this._taskfieldMapDictionary, value, nameof(this.TaskFieldMapDictionary));
            }
        }
        /// <summary>
        /// Works like the task map, but is stored under its own key.
        /// </summary>
        private Dictionary<int, int> _assignmentfieldMapDictionary = new Dictionary<int, int>();
        public Dictionary<int, int> AssignmentFieldMapDictionary
        {
            get { return this._assignmentfieldMapDictionary; }
            set
            {
                this.SetProperty(ref this._assignmentfieldMapDictionary, value, nameof(this.AssignmentFieldMapDictionary));
            }
        }

        /// <summary>
        /// ToString() of each member is the custom property key. Renaming a member therefore
        /// changes its key, and values saved under the old name would no longer be found.
        /// </summary>
        private enum ChangeImportSetting
        {
            ChangeImport_TrackingUID,
            ChangeImport_TaskFieldsToIgnore,
            ChangeImport_AssignmentFieldsToIgnore,
            ChangeImport_ResourceFieldsToIgnore,
            ChangeImport_TaskFieldMap,
            ChangeImport_AssignmentFieldMap,
            ChangeImport_ResourceFieldMap,
            ChangeImport_ChangedTaskOptions,
            ChangeImport_AddedTaskOptions,
            ChangeImport_AcceptDeletedTasks,
            ChangeImport_AcceptChangedResources,
            ChangeImport_AcceptAddedResources,
            ChangeImport_AcceptDeletedResources,
            ChangeImport_ResourceTrackingUID,
            ChangeImport_AcceptSetBaselinePlans,
            ChangeImport_AcceptSetInterimPlans,
            ChangeImport_AcceptClearedInterimPlans
        }

        /// <summary>
        /// The tracking mode passed to the base is always Import. The app object and the project
        /// are handed on as given.
        /// </summary>
        public ChangeImporterSettings(IAldeTix ssiApp, Project prj) : base(ssiApp,prj,ChangeTrackingMode.Import) { }

        /// <summary>
        /// Registers each import option with a default value: empty field maps, new option objects,
        /// and true for all four accept flags.
        /// </summary>
        protected override void SetupProjectLevelSettings()
        {
            base.SetupProjectLevelSettings();
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_TaskFieldMap.ToString(), new Dictionary<int, int>());
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_AssignmentFieldMap.ToString(), new Dictionary<int, int>());
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_ChangedTaskOptions.ToString(), new ChangedTaskImportSettings());
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_AddedTaskOptions.ToString(), new AddedTaskImportSettings());
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_AcceptDeletedTasks.ToString(), true);
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_AcceptSetBaselinePlans.ToString(), true);
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_AcceptSetInterimPlans.ToString(), true);
            _prj.AddCustomProperty(ChangeImportSetting.ChangeImport_AcceptClearedInterimPlans.ToString(), true);
        }

        public override void GetProjectLevelSettings()
        {
            base.GetProjectLevelSettings();
            // Each read passes the same default value that setup registers. Assigning through the
            // properties sends every loaded value through SetProperty.
            TaskFieldMapDictionary = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_TaskFieldMap.ToString(), new Dictionary<int, int>());
            AssignmentFieldMapDictionary = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_AssignmentFieldMap.ToString(), new Dictionary<int, int>());
            ChangedTaskImportOptions = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_ChangedTaskOptions.ToString(), new ChangedTaskImportSettings());
            AddedTaskImportOptions = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_AddedTaskOptions.ToString(), new AddedTaskImportSettings());
            AcceptDeletedTasks = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_AcceptDeletedTasks.ToString(), true);
            AcceptSetBaselinePlans = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_AcceptSetBaselinePlans.ToString(), true);
            AcceptSetInterimPlans = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_AcceptSetInterimPlans.ToString(), true);
            AcceptClearedInterimPlans = _prj.GetCustomProperty(ChangeImportSetting.ChangeImport_AcceptClearedInterimPlans.ToString(), true);
        }

        /// <summary>
        /// Writes the current in-memory values under the same keys as setup and reading. This
        /// includes whatever entries the field-map dictionaries hold at the time of the call.
        /// </summary>
        protected override void SaveProjectLevelSettings()
        {
            base.SaveProjectLevelSettings();
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_TaskFieldMap.ToString(), TaskFieldMapDictionary);
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_AssignmentFieldMap.ToString(), AssignmentFieldMapDictionary);
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_ChangedTaskOptions.ToString(), ChangedTaskImportOptions);
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_AddedTaskOptions.ToString(), AddedTaskImportOptions);
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_AcceptDeletedTasks.ToString(), AcceptDeletedTasks);
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_AcceptSetBaselinePlans.ToString(), AcceptSetBaselinePlans);
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_AcceptSetInterimPlans.ToString(), AcceptSetInterimPlans);
            _prj.SetCustomProperty(ChangeImportSetting.ChangeImport_AcceptClearedInterimPlans.ToString(), AcceptClearedInterimPlans);
        }
    }
}
