/*
 * Lets the user pick the task text field used as the summarization code for subproject
 * synchronization, shown through region navigation. The constructor lists the task text fields and
 * preselects the one whose constant matches the stored code field. Only after that does it
 * subscribe to its own PropertyChanged and to that of the summarization options. From then on, a
 * change on either side saves the options to the active project and publishes
 * PassPromptProjectSave with true. Because the handlers are attached after PopulateFields, the
 * initial selection does not cause a save.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using TalteRo.MultiProject;
using MibeTra.Events;

namespace MibeTra.ViewModels.MultiProject
{
    public class SyncRemoteProjectsHammockOptionsViewModel : MSProjectViewModelBase, INavigationAware
    {
        #region fields

        private readonly IEventAggregator _ea;

        #endregion fields
        #region Properties

        /// <summary>
        /// Supplies the SummarizationOptions object that this view model edits and saves.
        /// </summary>
        private ISubprojectSynchronizer _syncer;

        public ISubprojectSynchronizer Syncer
        {
            get => _syncer;
            set => SetProperty(ref _syncer, value);
        }

        private ObservableCollection<IMSPField> _textFields;

        public ObservableCollection<IMSPField> TextFields
        {
            get => _textFields;
            set => SetProperty(ref _textFields, value);
        }

        private IMSPField _selectedSummarizationCodeField;

        public IMSPField SelectedSummarizationCodeField
        {
            get => _selectedSummarizationCodeField;
            set => SetProperty(ref _selectedSummarizationCodeField, value);
        }

        #endregion
        #region Constructors

        public SyncRemoteProjectsHammockOptionsViewModel(IMSPHelper mspHelper,
             ISubprojectSynchronizer syncer, IEventAggregator ea) : base(mspHelper)
        {
            Title = "Summarization Options";
            
            Syncer = syncer;
            _ea = ea;
            PopulateFields();
            // Subscribing after PopulateFields keeps the initial assignment of TextFields and the
            // selection from saving the options.
            PropertyChanged += SyncRemoteProjectsHammockOptionsViewModel_PropertyChanged;
            Syncer.SummarizationOptions.PropertyChanged += SummarizationOptions_PropertyChanged;
        }
        #endregion Constructors

        #region Methods

        /// <summary>
        /// Any change to an options property is saved right away; there is no separate save
        /// command.
        /// </summary>
        private void SummarizationOptions_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Syncer.SummarizationOptions.SaveProperties(_mspHelper.Application.ActiveProject);
            _ea.GetEvent<PassPromptProjectSave>().Publish(true);
        }

        private void SyncRemoteProjectsHammockOptionsViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // The save below runs on every property change of this view model, not only on a new
            // selection; assigning TextFields also saves.
            if (e.PropertyName == "SelectedSummarizationCodeField" && SelectedSummarizationCodeField != null)
            {
                // A null selection, such as when no text field matches the stored code, leaves the
                // code field as it is.
                Syncer.SummarizationOptions.CodeField = SelectedSummarizationCodeField.FieldConstant;
                
            }
            Syncer.SummarizationOptions.SaveProperties(_mspHelper.Application.ActiveProject);
            _ea.GetEvent<PassPromptProjectSave>().Publish(true);
        }

        private void PopulateFields()
        {
            // Replaces the whole collection instead of appending, so calling this again does not
            // duplicate entries.
            TextFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text,
                PjFieldType.pjTask));
            SelectedSummarizationCodeField = TextFields.Where(f => f.FieldConstant == Syncer.SummarizationOptions.CodeField).FirstOrDefault();
        }

        /// <summary>
        /// Returning true makes region navigation reuse this instance, so the handlers are
        /// subscribed once per instance.
        /// </summary>
        public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            return true;
        }

        public void OnNavigatedFrom(NavigationContext navigationContext)
        {

        }

        public void OnNavigatedTo(NavigationContext navigationContext)
        {
        }
        #endregion Methods
    }
}
