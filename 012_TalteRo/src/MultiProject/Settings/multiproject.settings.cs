/*
 * Bindable option sets for the multi-project tools: distributing subprojects out of a master,
 * integrating subprojects into a master, and handoff naming for external-link conversion. Every
 * setter goes through Prism's SetProperty, which stores the value and raises PropertyChanged only
 * on a real change, so bound UI refreshes. The first two classes set defaults from their
 * constructors. The converter settings have no constructor and start at C# defaults.
 */
using MSProjectUtilities;
using TalteRo.ChangeTracking;
using TalteRo.MultiProject;
using TalteRo.MultiProject.Models;
using Prism.Mvvm;
using System.Collections.ObjectModel;

namespace TalteRo.MultiProject.Settings
{
    public partial class DistributeSubprojectSettings : BindableBase
    {
        #region Private Fields

        /// <summary>
        /// The defaults give an empty collection. Replacing the whole collection notifies through
        /// SetProperty, while adding or removing items raises only the collection's own change
        /// events.
        /// </summary>
        private ObservableCollection<SubprojectDistributeDto> _subprojectsToDistribute;
        private bool _copyStartFinishDates;
        private StartFinishFields _selectedStartFinishField;
        private bool _copyUIDs;
        private bool _addSFNETToInputs;
        private bool _addDeadlineToOutputs;

        #endregion Private Fields

        #region Public Properties

        public ObservableCollection<SubprojectDistributeDto> SubprojectsToDistribute
        {
            get { return _subprojectsToDistribute; }
            set { SetProperty(ref _subprojectsToDistribute, value); }
        }

        public bool CopyStartFinishDates
        {
            get { return _copyStartFinishDates; }
            set { SetProperty(ref _copyStartFinishDates, value); }
        }

        public StartFinishFields SelectedStartFinishField
        {
            get { return _selectedStartFinishField; }
            set { SetProperty(ref _selectedStartFinishField, value); }
        }

        public bool CopyUIDs
        {
            get { return _copyUIDs; }
            set { SetProperty(ref _copyUIDs, value); }
        }

        /// <summary>
        /// Not assigned in SetDefaultValues, so it starts at its backing field's own initial value.
        /// </summary>
        public MSProjectUtilities.Fields.IMSPField CopyUIDSelectedField
        {
            get { return _copyUIDSelectedField; }
            set { SetProperty(ref _copyUIDSelectedField, value); }
        }

        public bool AddSFNETToInputs
        {
            get { return _addSFNETToInputs; }
            set { SetProperty(ref _addSFNETToInputs, value); }
        }

        public bool AddDeadlineToOutputs
        {
            get { return _addDeadlineToOutputs; }
            set { SetProperty(ref _addDeadlineToOutputs, value); }
        }

        #endregion

        #region CTOR
        public DistributeSubprojectSettings()
        {
            SetDefaultValues();
        }

        /// <summary>
        /// Assigns through the properties. Setting the bools to false matches their field defaults,
        /// so SetProperty sees no change for them. Only the new collection and the date-field
        /// choice can change state.
        /// </summary>
        private void SetDefaultValues()
        {
            SubprojectsToDistribute = new ObservableCollection<SubprojectDistributeDto>();
            CopyStartFinishDates = false;
            SelectedStartFinishField = StartFinishFields.ActualStart_ActualFinish;
            CopyUIDs = false;
            AddSFNETToInputs = false;
            AddDeadlineToOutputs = false;
        }
        #endregion
    }

    /// <summary>
    /// Options for integrating subprojects into a master project, defaulting to actual start and
    /// finish dates with alerts shown.
    /// </summary>
    public class IntegrateSubprojectsSettings : BindableBase
    {
        #region Private Fields

        private bool _copySubprojectDates;
        private bool _linkToSourceFile;
        private StartFinishFields _selectedStartFinishField;
        private bool _showAlerts;
        private bool _setMasterProjectStartDate;
        private bool _copySubprojectCalendarsToMaster;

        #endregion

        #region Public Properties

        public bool CopySubprojectDates
        {
            get { return _copySubprojectDates; }
            set { SetProperty(ref _copySubprojectDates, value); }
        }

        public bool LinkToSourceFile
        {
            get { return _linkToSourceFile; }
            set { SetProperty(ref _linkToSourceFile, value); }
        }

        public StartFinishFields SelectedStartFinishField
        {
            get { return _selectedStartFinishField; }
            set { SetProperty(ref _selectedStartFinishField, value); }
        }

        public bool ShowAlerts
        {
            get { return _showAlerts; }
            set { SetProperty(ref _showAlerts, value); }
        }
        public bool SetMasterProjectStartDate
        {
            get { return _setMasterProjectStartDate; }
            set { SetProperty(ref _setMasterProjectStartDate, value); }
        }
        public bool CopySubprojectCalendarsToMaster
        {
            get { return _copySubprojectCalendarsToMaster; }
            set { SetProperty(ref _copySubprojectCalendarsToMaster, value); }
        }
        #endregion

        #region CTOR
        public IntegrateSubprojectsSettings()
        {
            SetDefaultValues();
        }

        /// <summary>
        /// Alerts are on by default. SetMasterProjectStartDate and CopySubprojectCalendarsToMaster
        /// are not assigned here, so they stay false until set.
        /// </summary>
        private void SetDefaultValues()
        {
            SelectedStartFinishField = StartFinishFields.ActualStart_ActualFinish;
            ShowAlerts = true;
            LinkToSourceFile = false;
            CopySubprojectDates = false;
        }
        #endregion
    }

    /// <summary>
    /// Handoff naming options for external-link conversion: a delimiter character and a digit
    /// count. With no constructor, they start as '\0' and 0 until assigned.
    /// </summary>
    public class ExternalDependencyConverterSettings : BindableBase
    {
        #region Private Fields
        private char _handoffPrefixDelimiter;
        private int _handoffNumberDigits;
        #endregion

        #region Public Properties
        public char HandoffPrefixDelimiter
        {
            get => _handoffPrefixDelimiter;
            set => SetProperty(ref _handoffPrefixDelimiter, value);
        }

        public int HandoffNumberDigits
        {
            get => _handoffNumberDigits;
            set => SetProperty(ref _handoffNumberDigits, value);
        }
        #endregion
    }
}
