/*
 * Lets the user pick which task text field serves as the PUID field for one-to-one syncing, and
 * writes the sync options back to the active project whenever they change. The field list and the
 * current selection are loaded once, at construction. After that, any change to this view model or
 * to the options saves them to the project and publishes a save prompt.
 */
using System.Collections.ObjectModel;
using System.Linq;

using MSProjectUtilities;
using MSProjectUtilities.Fields;

using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using Prism.Services.Dialogs;

using MibeTra.Events;

using TalteRo.MultiProject;

namespace MibeTra.ViewModels.MultiProject
{
	public partial class SyncRemoteProjectsOneToOneOptionsViewModel : MSProjectViewModelBase, INavigationAware
	{
		/// <summary>
		/// Used to publish PassPromptProjectSave after each save of the options, which the parent
		/// sync dialog turns into its PromptSave flag.
		/// </summary>
		private readonly IEventAggregator _ea;

		#region [ Properties ]

		public ISubprojectSynchronizer Syncer
		{
			get
			{
				return _syncer;
			}
			set
			{
				SetProperty(ref _syncer, value);
			}
		}

		public ObservableCollection<IMSPField> TextFields
		{
			get
			{
				return _textFields;
			}
			set
			{
				SetProperty(ref _textFields, value);
			}
		}

		public IMSPField SelectedPUIDField
		{
			get
			{
				return _selectedPUIDField;
			}
			set
			{
				SetProperty(ref _selectedPUIDField, value);
			}
		}

		#endregion

		#region [ Constuctors ]

		public SyncRemoteProjectsOneToOneOptionsViewModel(IMSPHelper mspHelper, ISubprojectSynchronizer syncer, IEventAggregator ea)
			: base(mspHelper)
		{
			Title = "One-To-One Sync Options";
			Syncer = syncer;
			_ea = ea;
			PopulateFields();
			// Handlers are attached only after PopulateFields, so setting TextFields and
			// SelectedPUIDField during construction neither saves the options nor raises a save
			// prompt.
			this.PropertyChanged += SyncRemoteProjectsOneToOneOptionsViewModel_PropertyChanged;
			Syncer.OneToOneOptions.PropertyChanged += OneToOneOptions_PropertyChanged;
		}

		#endregion

		#region [ Event Handlers ]

		private void OneToOneOptions_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
		{
			Syncer.OneToOneOptions.SaveProperties(_mspHelper.Application.ActiveProject);
			_ea.GetEvent<PassPromptProjectSave>().Publish(true);
		}

		private void SyncRemoteProjectsOneToOneOptionsViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
		{
			// Only a change to SelectedPUIDField copies its FieldConstant into the options; any
			// other property change still saves and prompts.
			if (e.PropertyName == "SelectedPUIDField") Syncer.OneToOneOptions.PUIDField = SelectedPUIDField.FieldConstant;
			Syncer.OneToOneOptions.SaveProperties(_mspHelper.Application.ActiveProject);
			_ea.GetEvent<PassPromptProjectSave>().Publish(true);
		}

		#endregion

		#region [ Procedures ]

		private void PopulateFields()
		{
			// Lists only text fields of task type, so the PUID can be chosen only from those.
			TextFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask));
			// FirstOrDefault leaves the selection null when the stored PUIDField matches none of
			// the listed fields.
			SelectedPUIDField = TextFields.Where(f => f.FieldConstant == Syncer.OneToOneOptions.PUIDField).FirstOrDefault();
		}

		#endregion

		#region [ INavigationAware Interface Implementations ]

		public bool IsNavigationTarget(NavigationContext navigationContext) { return true; }
		public void OnNavigatedFrom(NavigationContext navigationContext) { }
		public void OnNavigatedTo(NavigationContext navigationContext) { }

		#endregion
	}
}
