/*
 * Lets a user choose which Microsoft Project task field supplies each item of task data, and keeps
 * those choices in Settings.TaskFieldData. The constructor fills one list of candidate fields per
 * item through the helper's field lookups. It then selects each item's entry from the stored
 * settings, and only after that starts listening to its own and the settings' change events. From
 * then on, every change to a selection property is written back into Settings.TaskFieldData as a
 * PjField constant, and optional items are stored as null when no field is chosen. When
 * TaskFieldData itself is replaced, all selections are reloaded with the write-back handler
 * detached.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;
using ElvaZa.IPMDAR.Settings;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Threading.Tasks;
using MSProjectUtilities;
using MSProjectUtilities.Fields;

namespace ElvaZa.IPMDAR.ViewModels {
    public partial class TasksViewModel : CrossReferencerBase
    {
        /// <summary>
        /// Current selection for each task item, one per bindable Selected property; the
        /// constructor sets them through SetDefaultValues, and afterwards each change is mirrored
        /// into Settings.TaskFieldData by TasksViewModel_PropertyChanged.
        /// </summary>
        private IMSPField _selectedAssessedPercentCompleteField, _selectedCalculatedPercentCompleteField, _selectedCommentsField, _selectedControlAccountField, _selectedCriticalPathField, _selectedDrivingPathField, _selectedEVTField, _selectedIMPIdField, _selectedNameField, _selectedOBSField, _selectedOtherEVTField, _selectedPlanningLevelIDField, _selectedSOWRefField, _selectedSourceSubprojectField, _selectedSourceTaskRefField, _selectedSubcontractorRefField, _selectedTaskSubtypeField, _selectedUniqueIDField, _selectedWBSField, _selectedWorkPackageField;
        /// <summary>
        /// Candidate lists shown for each selection, created empty in the constructor and filled
        /// once by PopulateOptions; _selectedOtherEVTField has no list of its own and is resolved
        /// against _evtFieldOptions.
        /// </summary>
        private ObservableCollection<IMSPField> _assessedPercentCompleteFieldOptions, _calculatedPercentCompleteFieldOptions, _commentsFieldOptions, _controlAccountFieldOptions, _criticalPathFieldOptions, _drivingPathFieldOptions, _evtFieldOptions, _impIdFieldOptions, _nameFieldOptions, _obsFieldOptions, _planningLevelIDFieldOptions, _sourceSubprojectFieldOptions, _sourceTaskRefFieldOptions, _sowRefFieldOptions, _subcontractorRefFieldOptions, _taskSubtypeFieldOptions, _uniqueIdFieldOptions, _wbsFieldOptions, _workPackageFieldOptions;
        private bool _addCAField2;

        /// <summary>
        /// Setters in this class go through SetProperty, which raises PropertyChanged only when the
        /// new value differs; that event is what drives the write-back into settings, so assigning
        /// a field directly instead of through its property would skip saving.
        /// </summary>
        public IMSPField SelectedUniqueIDField
        {
            get
            {
                return _selectedUniqueIDField;
            }
            set
            {
                SetProperty(ref _selectedUniqueIDField, value);
            }
        }

        /// <summary>
        /// The collection instance comes from the constructor and is filled in place by
        /// PopulateOptions; assigning a new collection through this setter raises a change
        /// notification but does not re-run selection from settings.
        /// </summary>
        public ObservableCollection<IMSPField> UniqueIDFieldOptions
        {
            get
            {
                return _uniqueIdFieldOptions;
            }
            set
            {
                SetProperty(ref _uniqueIdFieldOptions, value);
            }
        }

        public IMSPField SelectedNameField
        {
            get
            {
                return _selectedNameField;
            }
            set
            {
                SetProperty(ref _selectedNameField, value);
            }
        }

        public ObservableCollection<IMSPField> NameFieldOptions
        {
            get
            {
                return _nameFieldOptions;
            }
            set
            {
                SetProperty(ref _nameFieldOptions, value);
            }
        }

        public IMSPField SelectedTaskSubtypeField
        {
            get
            {
                return _selectedTaskSubtypeField;
            }
            set
            {
                SetProperty(ref _selectedTaskSubtypeField, value);
            }
        }

        public ObservableCollection<IMSPField> TaskSubtypeFieldOptions
        {
            get
            {
                return _taskSubtypeFieldOptions;
            }
            set
            {
                SetProperty(ref _taskSubtypeFieldOptions, value);
            }
        }

        public IMSPField SelectedPlanningLevelIDField
        {
            get
            {
                return _selectedPlanningLevelIDField;
            }
            set
            {
                SetProperty(ref _selectedPlanningLevelIDField, value);
            }
        }

        public ObservableCollection<IMSPField> PlanningLevelIDFieldOptions
        {
            get
            {
                return _planningLevelIDFieldOptions;
            }
            set
            {
                SetProperty(ref _planningLevelIDFieldOptions, value);
            }
        }

        public IMSPField SelectedWBSField
        {
            get
            {
                return _selectedWBSField;
            }
            set
            {
                SetProperty(ref _selectedWBSField, value);
            }
        }

        public ObservableCollection<IMSPField> WBSFieldOptions
        {
            get
            {
                return _wbsFieldOptions;
            }
            set
            {
                SetProperty(ref _wbsFieldOptions, value);
            }
        }

        public IMSPField SelectedOBSField
        {
            get
            {
                return _selectedOBSField;
            }
            set
            {
                SetProperty(ref _selectedOBSField, value);
            }
        }

        public ObservableCollection<IMSPField> OBSFieldOptions
        {
            get
            {
                return _obsFieldOptions;
            }
            set
            {
                SetProperty(ref _obsFieldOptions, value);
            }
        }

        public IMSPField SelectedControlAccountField
        {
            get
            {
                return _selectedControlAccountField;
            }
            set
            {
                SetProperty(ref _selectedControlAccountField, value);
            }
        }

        public ObservableCollection<IMSPField> ControlAccountFieldOptions
        {
            get
            {
                return _controlAccountFieldOptions;
            }
            set
            {
                SetProperty(ref _controlAccountFieldOptions, value);
            }
        }

        public IMSPField SelectedWorkPackageField
        {
            get
            {
                return _selectedWorkPackageField;
            }
            set
            {
                SetProperty(ref _selectedWorkPackageField, value);
            }
        }

        public ObservableCollection<IMSPField> WorkPackageFieldOptions
        {
            get
            {
                return _workPackageFieldOptions;
            }
            set
            {
                SetProperty(ref _workPackageFieldOptions, value);
            }
        }

        public IMSPField SelectedIMPIdField
        {
            get
            {
                return _selectedIMPIdField;
            }
            set
            {
                SetProperty(ref _selectedIMPIdField, value);
            }
        }

        public ObservableCollection<IMSPField> IMPIdFieldOptions
        {
            get
            {
                return _impIdFieldOptions;
            }
            set
            {
                SetProperty(ref _impIdFieldOptions, value);
            }
        }

        public IMSPField SelectedSOWRefField
        {
            get
            {
                return _selectedSOWRefField;
            }
            set
            {
                SetProperty(ref _selectedSOWRefField, value);
            }
        }

        public ObservableCollection<IMSPField> SOWRefFieldOptions
        {
            get
            {
                return _sowRefFieldOptions;
            }
            set
            {
                SetProperty(ref _sowRefFieldOptions, value);
            }
        }

        public IMSPField SelectedSubcontractorRefField
        {
            get
            {
                return _selectedSubcontractorRefField;
            }
            set
            {
                SetProperty(ref _selectedSubcontractorRefField, value);
            }
        }

        public ObservableCollection<IMSPField> SubcontractorRefFieldOptions
        {
            get
            {
                return _subcontractorRefFieldOptions;
            }
            set
            {
                SetProperty(ref _subcontractorRefFieldOptions, value);
            }
        }

        public IMSPField SelectedEVTField
        {
            get
            {
                return _selectedEVTField;
            }
            set
            {
                SetProperty(ref _selectedEVTField, value);
            }
        }

        public ObservableCollection<IMSPField> EVTFieldOptions
        {
            get
            {
                return _evtFieldOptions;
            }
            set
            {
                SetProperty(ref _evtFieldOptions, value);
            }
        }

        /// <summary>
        /// Shares EVTFieldOptions with SelectedEVTField, so both selections come from the same
        /// list.
        /// </summary>
        public IMSPField SelectedOtherEVTField
        {
            get
            {
                return _selectedOtherEVTField;
            }
            set
            {
                SetProperty(ref _selectedOtherEVTField, value);
            }
        }

        public IMSPField SelectedSourceSubprojectField
        {
            get
            {
                return _selectedSourceSubprojectField;
            }
            set
            {
                SetProperty(ref _selectedSourceSubprojectField, value);
            }
        }

        public ObservableCollection<IMSPField> SourceSubprojectFieldOptions
        {
            get
            {
                return _sourceSubprojectFieldOptions;
            }
            set
            {
                SetProperty(ref _sourceSubprojectFieldOptions, value);
            }
        }

        public IMSPField SelectedSourceTaskRefField
        {
            get
            {
                return _selectedSourceTaskRefField;
            }
            set
            {
                SetProperty(ref _selectedSourceTaskRefField, value);
            }
        }

        public ObservableCollection<IMSPField> SourceTaskRefFieldOptions
        {
            get
            {
                return _sourceTaskRefFieldOptions;
            }
            set
            {
                SetProperty(ref _sourceTaskRefFieldOptions, value);
            }
        }

        public IMSPField SelectedCommentsField
        {
            get
            {
                return _selectedCommentsField;
            }
            set
            {
                SetProperty(ref _selectedCommentsField, value);
            }
        }

        public ObservableCollection<IMSPField> CommentsFieldOptions
        {
            get
            {
                return _commentsFieldOptions;
            }
            set
            {
                SetProperty(ref _commentsFieldOptions, value);
            }
        }

        public IMSPField SelectedCriticalPathField
        {
            get
            {
                return _selectedCriticalPathField;
            }
            set
            {
                SetProperty(ref _selectedCriticalPathField, value);
            }
        }

        public ObservableCollection<IMSPField> CriticalPathFieldOptions
        {
            get
            {
                return _criticalPathFieldOptions;
            }
            set
            {
                SetProperty(ref _criticalPathFieldOptions, value);
            }
        }

        public IMSPField SelectedDrivingPathField
        {
            get
            {
                return _selectedDrivingPathField;
            }
            set
            {
                SetProperty(ref _selectedDrivingPathField, value);
            }
        }

        public ObservableCollection<IMSPField> DrivingPathFieldOptions
        {
            get
            {
                return _drivingPathFieldOptions;
            }
            set
            {
                SetProperty(ref _drivingPathFieldOptions, value);
            }
        }

        /// <summary>
        /// Like the unique ID, name and critical path selections, this one has no None entry in its
        /// list, and its change handler reads FieldConstant directly rather than mapping it to
        /// null.
        /// </summary>
        public IMSPField SelectedCalculatedPercentCompleteField
        {
            get
            {
                return _selectedCalculatedPercentCompleteField;
            }
            set
            {
                SetProperty(ref _selectedCalculatedPercentCompleteField, value);
            }
        }

        public ObservableCollection<IMSPField> CalculatedPercentCompleteFieldOptions
        {
            get
            {
                return _calculatedPercentCompleteFieldOptions;
            }
            set
            {
                SetProperty(ref _calculatedPercentCompleteFieldOptions, value);
            }
        }

        /// <summary>
        /// Optional: its list starts with a None entry, and a cleared choice is saved as null
        /// through GetSelectedOptionalFieldConstant.
        /// </summary>
        public IMSPField SelectedAssessedPercentCompleteField
        {
            get
            {
                return _selectedAssessedPercentCompleteField;
            }
            set
            {
                SetProperty(ref _selectedAssessedPercentCompleteField, value);
            }
        }

        public ObservableCollection<IMSPField> AssessedPercentCompleteFieldOptions
        {
            get
            {
                return _assessedPercentCompleteFieldOptions;
            }
            set
            {
                SetProperty(ref _assessedPercentCompleteFieldOptions, value);
            }
        }

        /// <summary>
        /// A bindable flag with no option list; the change handler in this file has no branch for
        /// it, so changing it writes nothing into Settings.TaskFieldData here.
        /// </summary>
        public bool AddCAField2
        {
            get
            {
                return _addCAField2;
            }
            set
            {
                SetProperty(ref _addCAField2, value);
            }
        }

        /// <summary>
        /// Order matters: the lists must be filled before SetDefaultValues looks up entries in
        /// them, and the handlers are attached last so that the initial selections taken from
        /// settings are not written straight back into settings.
        /// </summary>
        public TasksViewModel(I_IPMDAR_Settings settings, IMSPHelper mspHelper) : base(mspHelper, settings)
        {
            _uniqueIdFieldOptions = new ObservableCollection<IMSPField>();
            _nameFieldOptions = new ObservableCollection<IMSPField>();
            _taskSubtypeFieldOptions = new ObservableCollection<IMSPField>();
            _planningLevelIDFieldOptions = new ObservableCollection<IMSPField>();
            _wbsFieldOptions = new ObservableCollection<IMSPField>();
            _obsFieldOptions = new ObservableCollection<IMSPField>();
            _controlAccountFieldOptions = new ObservableCollection<IMSPField>();
            _workPackageFieldOptions = new ObservableCollection<IMSPField>();
            _impIdFieldOptions = new ObservableCollection<IMSPField>();
            _sowRefFieldOptions = new ObservableCollection<IMSPField>();
            _subcontractorRefFieldOptions = new ObservableCollection<IMSPField>();
            _evtFieldOptions = new ObservableCollection<IMSPField>();
            _sourceSubprojectFieldOptions = new ObservableCollection<IMSPField>();
            _sourceTaskRefFieldOptions = new ObservableCollection<IMSPField>();
            _commentsFieldOptions = new ObservableCollection<IMSPField>();
            _criticalPathFieldOptions = new ObservableCollection<IMSPField>();
            _drivingPathFieldOptions = new ObservableCollection<IMSPField>();
            _calculatedPercentCompleteFieldOptions = new ObservableCollection<IMSPField>();
            _assessedPercentCompleteFieldOptions = new ObservableCollection<IMSPField>();

            // Caption shown for this step; Title is declared on the base class.
            Title = "Task Information";
            PopulateOptions();
            SetDefaultValues();
            PropertyChanged += TasksViewModel_PropertyChanged;
            Settings.PropertyChanged += Settings_PropertyChanged;
        }

        /// <summary>
        /// Reacts only when the settings object announces a change named TaskFieldData; changes
        /// under any other property name are ignored.
        /// </summary>
        private void Settings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(Settings.TaskFieldData))
            {
                // Detaching first keeps SetDefaultValues from firing the write-back handler for
                // every selection it assigns, which would write the values just read back into the
                // new TaskFieldData, possibly altered if a stored constant maps to a different
                // list entry. The handler is re-attached at once so that later user changes are
                // saved again.
                PropertyChanged -= TasksViewModel_PropertyChanged;
                SetDefaultValues();
                PropertyChanged += TasksViewModel_PropertyChanged;
            }
        }

        /// <summary>
        /// The branches are separate ifs rather than else-ifs; because one event carries one
        /// property name, at most one branch runs per change. Names with no branch, such as the
        /// option lists or AddCAField2, pass through without touching settings.
        /// </summary>
        private void TasksViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedUniqueIDField))
            {
                // Required selections (unique ID, name, critical path, calculated percent
                // complete) store FieldConstant as is, because their lists offer no None entry to
                // clear them.
                Settings.TaskFieldData.IDField = SelectedUniqueIDField.FieldConstant;
            }
            if (e.PropertyName == nameof(SelectedNameField))
            {
                Settings.TaskFieldData.TaskNameField = SelectedNameField.FieldConstant;
            }
            if (e.PropertyName == nameof(SelectedCriticalPathField))
            {
                Settings.TaskFieldData.CriticalPathField = SelectedCriticalPathField.FieldConstant;
            }
            if (e.PropertyName == nameof(SelectedCalculatedPercentCompleteField))
            {
                Settings.TaskFieldData.CalculatedPerCompleteField = SelectedCalculatedPercentCompleteField.FieldConstant;
            }
            // From here on every item is optional, and the value goes through
            // GetSelectedOptionalFieldConstant. For example, choosing the None entry for WBS
            // raises PropertyChanged for SelectedWBSField, and if that entry reports IsNull,
            // WBSField is set to null rather than to a constant.
            if (e.PropertyName == nameof(SelectedTaskSubtypeField))
            {
                Settings.TaskFieldData.TaskSubtypeField = GetSelectedOptionalFieldConstant(SelectedTaskSubtypeField);
            }
            if (e.PropertyName == nameof(SelectedPlanningLevelIDField))
            {
                Settings.TaskFieldData.TaskPlanningLevelIdField = GetSelectedOptionalFieldConstant(SelectedPlanningLevelIDField);
            }
            if (e.PropertyName == nameof(SelectedWBSField))
            {
                Settings.TaskFieldData.WBSField = GetSelectedOptionalFieldConstant(SelectedWBSField);
            }
            if (e.PropertyName == nameof(SelectedOBSField))
            {
                Settings.TaskFieldData.OBSField = GetSelectedOptionalFieldConstant(SelectedOBSField);
            }
            if (e.PropertyName == nameof(SelectedControlAccountField))
            {
                Settings.TaskFieldData.ControlAccountField = GetSelectedOptionalFieldConstant(SelectedControlAccountField);
            }
            if (e.PropertyName == nameof(SelectedWorkPackageField))
            {
                Settings.TaskFieldData.WorkPackageField = GetSelectedOptionalFieldConstant(SelectedWorkPackageField);
            }
            if (e.PropertyName == nameof(SelectedIMPIdField))
            {
                Settings.TaskFieldData.IMPIdField = GetSelectedOptionalFieldConstant(SelectedIMPIdField);
            }
            if (e.PropertyName == nameof(SelectedSOWRefField))
            {
                Settings.TaskFieldData.SOWReferenceField = GetSelectedOptionalFieldConstant(SelectedSOWRefField);
            }
            if (e.PropertyName == nameof(SelectedSubcontractorRefField))
            {
                Settings.TaskFieldData.SubcontractorRefField = GetSelectedOptionalFieldConstant(SelectedSubcontractorRefField);
            }
            if (e.PropertyName == nameof(SelectedEVTField))
            {
                Settings.TaskFieldData.EarnedValueTechniqueIdField = GetSelectedOptionalFieldConstant(SelectedEVTField);
            }
            // The Other EVT selection is saved to its own setting even though it picks from the
            // same list as the EVT selection.
            if (e.PropertyName == nameof(SelectedOtherEVTField))
            {
                Settings.TaskFieldData.OtherEarnedValueTechniqueField = GetSelectedOptionalFieldConstant(SelectedOtherEVTField);
            }
            if (e.PropertyName == nameof(SelectedSourceSubprojectField))
            {
                Settings.TaskFieldData.SourceSubprojectRefField = GetSelectedOptionalFieldConstant(SelectedSourceSubprojectField);
            }
            if (e.PropertyName == nameof(SelectedSourceTaskRefField))
            {
                Settings.TaskFieldData.SourceTaskRefField = GetSelectedOptionalFieldConstant(SelectedSourceTaskRefField);
            }
            if (e.PropertyName == nameof(SelectedDrivingPathField))
            {
                Settings.TaskFieldData.DrivingPathField = GetSelectedOptionalFieldConstant(SelectedDrivingPathField);
            }
            if (e.PropertyName == nameof(SelectedAssessedPercentCompleteField))
            {
                Settings.TaskFieldData.AssessedPercentCompleteField = GetSelectedOptionalFieldConstant(SelectedAssessedPercentCompleteField);
            }
            if (e.PropertyName == nameof(SelectedCommentsField))
            {
                Settings.TaskFieldData.CommentsField = GetSelectedOptionalFieldConstant(SelectedCommentsField);
            }
        }

        /// <summary>
        /// Maps a selection to the nullable constant stored in settings. A missing selection and a
        /// field that reports IsNull both give null, which is how "no field" is recorded; any other
        /// field gives its FieldConstant.
        /// </summary>
        private PjField? GetSelectedOptionalFieldConstant(IMSPField field)
        {
            if (field is null)
            {
                return null;
            }
            if (field.IsNull)
            {
                return null;
            }
            return field.FieldConstant;
        }

        /// <summary>
        /// Builds every candidate list in order, because several lists are made by copying another
        /// list with AddRange. That copy takes the source entries as they are at that moment, so a
        /// source list must be complete before it is copied, and later changes to it are not
        /// carried over.
        /// </summary>
        void PopulateOptions()
        {
            // Unique ID candidates: the task UniqueID and ID fields first, then every text task
            // field returned by the helper; there is no None entry because this item is required.
            UniqueIDFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskUniqueID));
            UniqueIDFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskID));
            UniqueIDFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));

            NameFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskName));
            NameFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));

            // Task subtype: a None entry, then the whole name list (task name plus text fields),
            // then number and duration task fields.
            TaskSubtypeFieldOptions.Add(MSPField.NoneField());
            TaskSubtypeFieldOptions.AddRange(NameFieldOptions);
            TaskSubtypeFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjTask));
            TaskSubtypeFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration, PjFieldType.pjTask));

            // Copies the finished subtype list, including its single None entry at the top, so
            // both items offer the same choices in the same order.
            PlanningLevelIDFieldOptions.AddRange(TaskSubtypeFieldOptions);

            // WBS: None, then the built-in WBS and outline number fields, then text and duration
            // task fields.
            WBSFieldOptions.Add(MSPField.NoneField());
            WBSFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskWBS));
            WBSFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskOutlineNumber));
            WBSFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            WBSFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration, PjFieldType.pjTask));

            // The OBS list (None, text fields, duration fields) is the template for the six lists
            // copied from it below, so it must be complete before those copies are made.
            OBSFieldOptions.Add(MSPField.NoneField());
            OBSFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            OBSFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration, PjFieldType.pjTask));

            ControlAccountFieldOptions.AddRange(OBSFieldOptions);

            WorkPackageFieldOptions.AddRange(OBSFieldOptions);

            IMPIdFieldOptions.AddRange(OBSFieldOptions);

            SOWRefFieldOptions.AddRange(OBSFieldOptions);

            SubcontractorRefFieldOptions.AddRange(OBSFieldOptions);

            EVTFieldOptions.AddRange(OBSFieldOptions);

            // Source subproject: None followed by the project, subproject and hyperlink task
            // fields only, with no generic custom fields; the source task reference list copies it
            // exactly.
            SourceSubprojectFieldOptions.Add(MSPField.NoneField());
            SourceSubprojectFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskProject));
            SourceSubprojectFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskSubproject));
            SourceSubprojectFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskHyperlink));
            SourceSubprojectFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskHyperlinkAddress));
            SourceSubprojectFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskHyperlinkHref));
            SourceSubprojectFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskHyperlinkSubAddress));

            SourceTaskRefFieldOptions.AddRange(SourceSubprojectFieldOptions);

            // Comments: None, the task notes field, then text task fields.
            CommentsFieldOptions.Add(MSPField.NoneField());
            CommentsFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskNotes));
            CommentsFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));

            // Critical path is required, so there is no None entry; its candidates are the
            // built-in critical field followed by text, flag and duration task fields.
            CriticalPathFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskCritical));
            CriticalPathFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            CriticalPathFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, PjFieldType.pjTask));
            CriticalPathFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration, PjFieldType.pjTask));

            // Driving path puts a None entry in front of a copy of the finished critical path
            // list, making it the optional version of the same choices.
            DrivingPathFieldOptions.Add(MSPField.NoneField());
            DrivingPathFieldOptions.AddRange(CriticalPathFieldOptions);

            // Calculated percent complete offers exactly two candidates, the percent complete and
            // percent work complete fields, and no None entry.
            CalculatedPercentCompleteFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskPercentComplete));
            CalculatedPercentCompleteFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskPercentWorkComplete));

            // Assessed percent complete: None, physical percent complete, then number task fields.
            AssessedPercentCompleteFieldOptions.Add(MSPField.NoneField());
            AssessedPercentCompleteFieldOptions.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskPhysicalPercentComplete));
            AssessedPercentCompleteFieldOptions.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjTask));
        }

        /// <summary>
        /// Copies each stored setting into its selection by looking it up in the matching candidate
        /// list through GetSelectedFieldFromSettings. Every assignment goes through a property
        /// setter and so can raise PropertyChanged; callers either run this before the write-back
        /// handler is attached (constructor) or detach it around the call
        /// (Settings_PropertyChanged).
        /// </summary>
        void SetDefaultValues()
        {
            SelectedUniqueIDField = GetSelectedFieldFromSettings(UniqueIDFieldOptions, Settings.TaskFieldData.IDField);
            SelectedNameField = GetSelectedFieldFromSettings(NameFieldOptions, Settings.TaskFieldData.TaskNameField);

            SelectedTaskSubtypeField = GetSelectedFieldFromSettings(TaskSubtypeFieldOptions, Settings.TaskFieldData.TaskSubtypeField);
            SelectedPlanningLevelIDField = GetSelectedFieldFromSettings(PlanningLevelIDFieldOptions, Settings.TaskFieldData.TaskPlanningLevelIdField);
            SelectedWBSField = GetSelectedFieldFromSettings(WBSFieldOptions, Settings.TaskFieldData.WBSField);
            SelectedOBSField = GetSelectedFieldFromSettings(OBSFieldOptions, Settings.TaskFieldData.OBSField);
            SelectedControlAccountField = GetSelectedFieldFromSettings(ControlAccountFieldOptions, Settings.TaskFieldData.ControlAccountField);
            SelectedWorkPackageField = GetSelectedFieldFromSettings(WorkPackageFieldOptions, Settings.TaskFieldData.WorkPackageField);
            SelectedIMPIdField = GetSelectedFieldFromSettings(IMPIdFieldOptions, Settings.TaskFieldData.IMPIdField);
            SelectedSOWRefField = GetSelectedFieldFromSettings(SOWRefFieldOptions, Settings.TaskFieldData.SOWReferenceField);
            SelectedSubcontractorRefField = GetSelectedFieldFromSettings(SubcontractorRefFieldOptions, Settings.TaskFieldData.SubcontractorRefField);
            SelectedEVTField = GetSelectedFieldFromSettings(EVTFieldOptions, Settings.TaskFieldData.EarnedValueTechniqueIdField);
            // Resolved against EVTFieldOptions, since the Other EVT item has no candidate list of
            // its own.
            SelectedOtherEVTField = GetSelectedFieldFromSettings(EVTFieldOptions, Settings.TaskFieldData.OtherEarnedValueTechniqueField);
            SelectedSourceSubprojectField = GetSelectedFieldFromSettings(SourceSubprojectFieldOptions, Settings.TaskFieldData.SourceSubprojectRefField);
            SelectedSourceTaskRefField = GetSelectedFieldFromSettings(SourceTaskRefFieldOptions, Settings.TaskFieldData.SourceTaskRefField);
            SelectedCriticalPathField = GetSelectedFieldFromSettings(CriticalPathFieldOptions, Settings.TaskFieldData.CriticalPathField);
            SelectedDrivingPathField = GetSelectedFieldFromSettings(DrivingPathFieldOptions, Settings.TaskFieldData.DrivingPathField);
            SelectedCalculatedPercentCompleteField = GetSelectedFieldFromSettings(CalculatedPercentCompleteFieldOptions, Settings.TaskFieldData.CalculatedPerCompleteField);
            SelectedAssessedPercentCompleteField = GetSelectedFieldFromSettings(AssessedPercentCompleteFieldOptions, Settings.TaskFieldData.AssessedPercentCompleteField);
            SelectedCommentsField = GetSelectedFieldFromSettings(CommentsFieldOptions, Settings.TaskFieldData.CommentsField);
        }
    }
}
