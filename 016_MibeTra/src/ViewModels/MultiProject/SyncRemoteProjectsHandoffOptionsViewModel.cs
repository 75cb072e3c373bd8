/*
 * Lets the user pick which Microsoft Project task fields hold handoff dates, handoff codes, giver
 * and receiver flags and the sync log, and writes each choice into the subproject synchronizer's
 * handoff options. The constructor fills the pick lists and restores the stored choices through
 * PopulateFields, and only then subscribes the change handlers, so restoring a choice does not
 * trigger a save. After that, any property change on this view model or on the handoff, posting or
 * getting options saves the matching options object into the active project and publishes a
 * PassPromptProjectSave event. A common settings dialog can change the identification fields, and
 * its OK result re-reads them into the selections.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using Prism.Services.Dialogs;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using TalteRo.MultiProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MibeTra.Views;
using MibeTra.Events;

namespace MibeTra.ViewModels.MultiProject
{
    public class SyncRemoteProjectsHandoffOptionsViewModel : MSProjectViewModelBase, INavigationAware
    {
        /// <summary>
        /// Used only to publish PassPromptProjectSave after each save, so other parts of the add-in
        /// can prompt for a project save.
        /// </summary>
        private readonly IEventAggregator _ea;
        /// <summary>
        /// Backing field for the lazily created command; it stays null until the command property
        /// is first read.
        /// </summary>
        private DelegateCommand _openMultiProjectCommonSettingsCommand;

        /// <summary>
        /// The order of steps matters: PopulateFields runs before the handlers are attached, so the
        /// selection setters it calls do not save to the project or publish. If it were moved after
        /// the subscriptions, opening the view would write the options and raise a save prompt.
        /// </summary>
        public SyncRemoteProjectsHandoffOptionsViewModel(MSProjectUtilities.IMSPHelper mspHelper, ISubprojectSynchronizer spSyncer, IEventAggregator ea)
            : base(mspHelper)
        {
            Title = "Handoff Options";
            SubprojectSyncer = spSyncer;
            _ea = ea;

            PopulateFields();
            PropertyChanged += SyncRemoteProjectsBasicOptionsViewModel_PropertyChanged;
            SubprojectSyncer.HandoffOptions.PropertyChanged += HandoffOptions_PropertyChanged;
            SubprojectSyncer.HandoffOptions.PostingOptions.PropertyChanged += PostingOptions_PropertyChanged;
            SubprojectSyncer.HandoffOptions.GettingOptions.PropertyChanged += GettingOptions_PropertyChanged;
        }

        /// <summary>
        /// Runs for any property of the handoff options, whatever its name, and saves only the
        /// HandoffOptions object to the active project, not the whole synchronizer.
        /// </summary>
        private void HandoffOptions_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            SubprojectSyncer.HandoffOptions.SaveProperties(_mspHelper.Application.ActiveProject);
            _ea.GetEvent<PassPromptProjectSave>().Publish(true);
        }
        /// <summary>
        /// Same pattern as the handler above, applied to the getting options alone.
        /// </summary>
        private void GettingOptions_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            SubprojectSyncer.HandoffOptions.GettingOptions.SaveProperties(_mspHelper.Application.ActiveProject);
            _ea.GetEvent<PassPromptProjectSave>().Publish(true);
        }
        /// <summary>
        /// Same pattern as the handler above, applied to the posting options alone.
        /// </summary>
        private void PostingOptions_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            SubprojectSyncer.HandoffOptions.PostingOptions.SaveProperties(_mspHelper.Application.ActiveProject);
            _ea.GetEvent<PassPromptProjectSave>().Publish(true);
        }
        /// <summary>
        /// Copies the field constant of the selection named by e.PropertyName into the matching
        /// options property. The save and publish steps at the end sit outside every branch, so
        /// they run for any property change on this view model. That includes changes to Title,
        /// SubprojectSyncer or the list properties.
        /// </summary>
        private void SyncRemoteProjectsBasicOptionsViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            #region Handoffs
            if (e.PropertyName == "SelectedPostGiverToReceiverField")
            {
                SubprojectSyncer.HandoffOptions.PostingOptions.GiverToReceiverDateField = SelectedPostGiverToReceiverField.FieldConstant;
            }
            if (e.PropertyName == "SelectedPostGiverToGiverField")
            {
                SubprojectSyncer.HandoffOptions.PostingOptions.GiverToGiverDateField = SelectedPostGiverToGiverField.FieldConstant;
            }
            if (e.PropertyName == "SelectedPostReceiverToReceiverField")
            {
                SubprojectSyncer.HandoffOptions.PostingOptions.ReceiverToReceiverDateField = SelectedPostReceiverToReceiverField.FieldConstant;
            }

            if (e.PropertyName == "SelectedGetGiverToReceiverField")
            {
                SubprojectSyncer.HandoffOptions.GettingOptions.GiverToReceiverDateField = SelectedGetGiverToReceiverField.FieldConstant;
            }
            if (e.PropertyName == "SelectedGetGiverToGiverField")
            {
                SubprojectSyncer.HandoffOptions.GettingOptions.GiverToGiverDateField = SelectedGetGiverToGiverField.FieldConstant;
            }
            if (e.PropertyName == "SelectedGetReceiverToReceiverField")
            {
                SubprojectSyncer.HandoffOptions.GettingOptions.ReceiverToReceiverDateField = SelectedGetReceiverToReceiverField.FieldConstant;
            }

            // The three identification selections are copied only when they are not null. A
            // selection that resolves to nothing leaves the stored constant as it was, but the
            // whole synchronizer is still saved below.
            if (e.PropertyName == "SelectedGiverReceiverCodeField" && SelectedGiverReceiverCodeField != null)
            {
                SubprojectSyncer.HandoffOptions.IdentificationOptions.HandoffCodeField = SelectedGiverReceiverCodeField.FieldConstant;
            }
            if (e.PropertyName == "SelectedGiverFlagField" && SelectedGiverFlagField != null)
            {
                SubprojectSyncer.HandoffOptions.IdentificationOptions.GiverFlagField = SelectedGiverFlagField.FieldConstant;
            }
            if (e.PropertyName == "SelectedReceiverFlagField" && SelectedReceiverFlagField != null)
            {
                SubprojectSyncer.HandoffOptions.IdentificationOptions.ReceiverFlagField = SelectedReceiverFlagField.FieldConstant;
            }
            // The log field is drawn from TextFields, the same list as the handoff code field, so
            // both can point at the same text field.
            if (e.PropertyName == "SelectedLogField")
            {
                SubprojectSyncer.HandoffOptions.SyncLogField = SelectedLogField.FieldConstant;
            }
            #endregion
            // Saves the whole synchronizer, not just the part that changed. This is a broader save
            // than the three options handlers above make.
            SubprojectSyncer.SaveProperties(_mspHelper.Application.ActiveProject);
            _ea.GetEvent<PassPromptProjectSave>().Publish(true);
        }

        #region Variables

        /// <summary>
        /// The synchronizer whose HandoffOptions, PostingOptions, GettingOptions and
        /// IdentificationOptions back every selection on this page. It is set once in the
        /// constructor, before the handlers are attached.
        /// </summary>
        private ISubprojectSynchronizer _subprojectSyncer;
        public ISubprojectSynchronizer SubprojectSyncer
        {
            get { return _subprojectSyncer; }
            set { SetProperty(ref _subprojectSyncer, value); }
        }

        #region Giver-to-Giver Dates

        /// <summary>
        /// Candidates for the giver-to-giver date: the built-in Deadline field, followed by every
        /// Finish-type and Date-type task field.
        /// </summary>
        private ObservableCollection<IMSPField> _giverToGiverFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> GiverToGiverFields
        {
            get { return _giverToGiverFields; }
            set { SetProperty(ref _giverToGiverFields, value); }
        }

        private IMSPField _selectedPostGiverToGiverField;
        public IMSPField SelectedPostGiverToGiverField
        {
            get { return _selectedPostGiverToGiverField; }
            set { SetProperty(ref _selectedPostGiverToGiverField, value); }
        }


        #endregion

        #region Start/Finish Dates

        /// <summary>
        /// Candidates shared by four selections: the built-in Start, then Start-type fields, the
        /// built-in Finish, then Finish-type and Date-type fields.
        /// </summary>
        private ObservableCollection<IMSPField> _startFinishDateFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> StartFinishDateFields
        {
            get { return _startFinishDateFields; }
            set { SetProperty(ref _startFinishDateFields, value); }
        }

        private IMSPField _selectedPostGiverToReceiverField;
        public IMSPField SelectedPostGiverToReceiverField
        {
            get { return _selectedPostGiverToReceiverField; }
            set { SetProperty(ref _selectedPostGiverToReceiverField, value); }
        }

        private IMSPField _selectedPostReceiverToReceiverField;
        public IMSPField SelectedPostReceiverToReceiverField
        {
            get { return _selectedPostReceiverToReceiverField; }
            set { SetProperty(ref _selectedPostReceiverToReceiverField, value); }
        }

        private IMSPField _selectedGetGiverToReceiverField;
        public IMSPField SelectedGetGiverToReceiverField
        {
            get { return _selectedGetGiverToReceiverField; }
            set { SetProperty(ref _selectedGetGiverToReceiverField, value); }
        }

        private IMSPField _selectedGetGiverToGiverField;
        public IMSPField SelectedGetGiverToGiverField
        {
            get { return _selectedGetGiverToGiverField; }
            set { SetProperty(ref _selectedGetGiverToGiverField, value); }
        }

        private IMSPField _selectedGetReceiverToReceiverField;
        public IMSPField SelectedGetReceiverToReceiverField
        {
            get { return _selectedGetReceiverToReceiverField; }
            set { SetProperty(ref _selectedGetReceiverToReceiverField, value); }
        }

        #endregion

        #region Text Fields

        /// <summary>
        /// Text-type task fields, shared by the handoff code selection and the sync log selection.
        /// </summary>
        private ObservableCollection<IMSPField> _textFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> TextFields
        {
            get { return _textFields; }
            set { SetProperty(ref _textFields, value); }
        }

        private IMSPField _selectedGiverReceiverCodeField;
        public IMSPField SelectedGiverReceiverCodeField
        {
            get { return _selectedGiverReceiverCodeField; }
            set { SetProperty(ref _selectedGiverReceiverCodeField, value); }
        }

        #endregion

        #region Flag Fields

        /// <summary>
        /// Flag-type task fields, shared by the giver flag and receiver flag selections.
        /// </summary>
        private ObservableCollection<IMSPField> _flagFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> FlagFields
        {
            get { return _flagFields; }
            set { SetProperty(ref _flagFields, value); }
        }

        private IMSPField _selectedGiverFlagField;
        public IMSPField SelectedGiverFlagField
        {
            get { return _selectedGiverFlagField; }
            set { SetProperty(ref _selectedGiverFlagField, value); }
        }

        private IMSPField _selectedReceiverFlagField;
        public IMSPField SelectedReceiverFlagField
        {
            get { return _selectedReceiverFlagField; }
            set { SetProperty(ref _selectedReceiverFlagField, value); }
        }

        private IMSPField _selectedLogField;
        public IMSPField SelectedLogField
        {
            get { return _selectedLogField; }
            set { SetProperty(ref _selectedLogField, value); }
        }

        #endregion
        #endregion

        #region Methods

        /// <summary>
        /// Rebuilds all four lists from the project's current fields and restores each selection by
        /// matching its FieldConstant against the value stored in the options. FirstOrDefault
        /// returns null when the stored constant is not in the list, so the selection then shows
        /// empty. It runs only from the constructor.
        /// </summary>
        private void PopulateFields()
        {
            // Clearing first means a second call cannot add duplicate entries to the lists.
            GiverToGiverFields.Clear();
            StartFinishDateFields.Clear();
            TextFields.Clear();
            FlagFields.Clear();

            var existingFields = new List<IMSPField>();
            // Refreshes the helper's custom field data before the queries below, so the lists
            // reflect the current state of the project.
            _mspHelper.Fields.RefreshCustomFields();
            // Gathers task fields of five data types into one list, which the later filters split
            // by DataType into the separate pick lists.
            existingFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Start, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask));
            existingFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Finish, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask));
            existingFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Date, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask));
            existingFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask));
            existingFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask));
            
            //Populate Giver-Giver Fields
            GiverToGiverFields.Add(_mspHelper.Fields.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskDeadline));
            // Finish fields go here but Start fields do not. For example, if the stored
            // GiverToGiverDateField equals the Deadline constant, the selection below resolves to
            // entry 0, the Deadline field added just above.
            GiverToGiverFields.AddRange(existingFields.Where(f => f.DataType == MSPFieldDataType.Finish || f.DataType == MSPFieldDataType.Date));

            // Posting and getting each keep their own giver-to-giver choice, but both are picked
            // from the same list.
            SelectedPostGiverToGiverField = GiverToGiverFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.PostingOptions.GiverToGiverDateField).FirstOrDefault();
            SelectedGetGiverToGiverField = GiverToGiverFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.GettingOptions.GiverToGiverDateField).FirstOrDefault();


            //Populate Start/Finish Date Fields
            StartFinishDateFields.Add(_mspHelper.Fields.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskStart));
            // The built-in Start and Finish fields are added apart from the type queries, so each
            // heads its own group in this order.
            StartFinishDateFields.AddRange(existingFields.Where(f => f.DataType == MSPFieldDataType.Start));
            StartFinishDateFields.Add(_mspHelper.Fields.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskFinish));
            StartFinishDateFields.AddRange(existingFields.Where(f => f.DataType == MSPFieldDataType.Finish));
            StartFinishDateFields.AddRange(existingFields.Where(f => f.DataType == MSPFieldDataType.Date));

            // Each of these selections is found by matching on FieldConstant, so the first entry
            // with that constant is the one selected.
            SelectedPostGiverToReceiverField = StartFinishDateFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.PostingOptions.GiverToReceiverDateField).FirstOrDefault();
            SelectedPostReceiverToReceiverField = StartFinishDateFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.PostingOptions.ReceiverToReceiverDateField).FirstOrDefault();
            SelectedGetGiverToReceiverField = StartFinishDateFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.GettingOptions.GiverToReceiverDateField).FirstOrDefault();
            SelectedGetReceiverToReceiverField = StartFinishDateFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.GettingOptions.ReceiverToReceiverDateField).FirstOrDefault();

            //Populate text fields
            TextFields.AddRange(existingFields.Where(f => f.DataType == MSPFieldDataType.Text));

            // If the stored handoff code constant is not a Text-type field, this selection is
            // null.
            SelectedGiverReceiverCodeField = TextFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.IdentificationOptions.HandoffCodeField).FirstOrDefault();
            SelectedLogField = TextFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.SyncLogField).FirstOrDefault();

            // The flag list is built after the text selections, but it is independent of them.
            FlagFields.AddRange(existingFields.Where(f => f.DataType == MSPFieldDataType.Flag));

            // The giver and receiver flags may resolve to the same field, since nothing here keeps
            // them apart.
            SelectedGiverFlagField = FlagFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.IdentificationOptions.GiverFlagField).FirstOrDefault();
            SelectedReceiverFlagField = FlagFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.IdentificationOptions.ReceiverFlagField).FirstOrDefault();

        }
        #endregion

        #region Options Dialog

        /// <summary>
        /// Built on first access and cached in the backing field, so bindings always receive the
        /// same command instance.
        /// </summary>
        public DelegateCommand OpenMultiProjectCommonSettingsCommand => _openMultiProjectCommonSettingsCommand ?? (_openMultiProjectCommonSettingsCommand = new DelegateCommand(ExecuteOpenMultiProjectCommonSettingsCommand));

        private void ExecuteOpenMultiProjectCommonSettingsCommand()
        {
            // Opens the common settings dialog and calls OnSettingsDialogClosed when it closes.
            // The selections of this view are refreshed only through that callback.
            ViewHelper.ShowDialogWindowCenter("MultiProjectToolsCommonSettings", null, OnSettingsDialogClosed, true);
        }

        /// <summary>
        /// On OK, re-resolves the three identification selections from the options the dialog may
        /// have changed. Setting them raises PropertyChanged, so the handler writes back any
        /// non-null constant, saves the synchronizer and publishes a save prompt. Any other result
        /// changes nothing.
        /// </summary>
        private void OnSettingsDialogClosed(IDialogResult obj)
        {
            if (obj.Result == ButtonResult.OK)
            {
                SelectedGiverReceiverCodeField = TextFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.IdentificationOptions.HandoffCodeField).FirstOrDefault();
                SelectedGiverFlagField = FlagFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.IdentificationOptions.GiverFlagField).FirstOrDefault();
                SelectedReceiverFlagField = FlagFields.Where(f => f.FieldConstant == SubprojectSyncer.HandoffOptions.IdentificationOptions.ReceiverFlagField).FirstOrDefault();
            }
        }

        #endregion

        #region INavigation

        /// <summary>
        /// Returning true lets the region reuse this instance rather than create a new one on each
        /// navigation.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return true;
        }

        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
        }

        /// <summary>
        /// Left empty, so the field lists and selections are not refreshed on navigation. They
        /// reflect only the project state read when the instance was constructed.
        /// </summary>
        public void OnNavigatedTo(NavigationContext navigationContext)
        {
        }
        #endregion
    }
}
