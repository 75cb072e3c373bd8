/*
 * Drives the SPD cross references dialog, which holds one values view model per cross reference
 * kind, all injected through the constructor. When the dialog opens, the CrossReferenceType
 * parameter picks the tab and fills CrossReferenceValues with that enum's members. Changing
 * SelectedCrossReferenceType fills the list again through the PropertyChanged handler. The save
 * command asks each of the four child view models to write its rows back into its settings object,
 * then shows a confirmation; the close command raises RequestClose.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using Prism.Commands;
using Prism.Services.Dialogs;
using System.Windows.Forms;
using System.Windows;
using CyraVik.Common.Forms.ViewModels;
using ElvaZa.IPMDAR.Enums;
using ElvaZa.IPMDAR.Settings;

namespace ElvaZa.IPMDAR.ViewModels
{
    /// <summary>
    /// Implements Prism's IDialogAware, so the dialog service calls OnDialogOpened with the
    /// parameters and listens to RequestClose.
    /// </summary>
    public class IPMDARCrossReferencesViewModel : CommonViewModelBase, IDialogAware
    {
		private int _selectedTabIndex;

        public int SelectedTabIndex
        {
            get { return _selectedTabIndex; }
            set { SetProperty(ref _selectedTabIndex, value); }
        }

        /// <summary>
        /// Holds the members of whichever enum was loaded, typed as Enum so one list can serve all
        /// four kinds.
        /// </summary>
        private ObservableCollection<Enum> _crossReferenceValues = new ObservableCollection<Enum>();

        private CrossReferenceType _selectedCrossReferenceType;

        public CrossReferenceType SelectedCrossReferenceType
        {
            get { return _selectedCrossReferenceType; }
            set { SetProperty(ref _selectedCrossReferenceType, value); }
        }

        private Enum _selectedCrossReferenceValue;

        public Enum SelectedCrossReferenceValue
        {
            get { return _selectedCrossReferenceValue; }
            set { SetProperty(ref _selectedCrossReferenceValue, value); }
        }

        public ObservableCollection<Enum> CrossReferenceValues
        {
            get { return _crossReferenceValues; }
            set { SetProperty(ref _crossReferenceValues, value); }
        }

        /// <summary>
        /// The first type argument selects which settings collection the child loads; see the
        /// child's constructor.
        /// </summary>
        private IPMDARCrossReferenceValuesViewModel<IPMDAR_TaskSubTypeCrossReferences, IPMDARTaskSubtype?> _taskSubtypeValuesViewModel;

        public IPMDARCrossReferenceValuesViewModel<IPMDAR_TaskSubTypeCrossReferences, IPMDARTaskSubtype?> TaskSubtypeValuesViewModel
        {
            get { return _taskSubtypeValuesViewModel; }
            set { SetProperty(ref _taskSubtypeValuesViewModel, value); }
        }

        private IPMDARCrossReferenceValuesViewModel<IPMDAR_TaskPlanningLevelIDCrossReferences, TaskPlanningLevelID?> _taskPlanningLevelIDValuesViewModel;

        public IPMDARCrossReferenceValuesViewModel<IPMDAR_TaskPlanningLevelIDCrossReferences, TaskPlanningLevelID?> TaskPlanningLevelIDValuesViewModel
        {
            get { return _taskPlanningLevelIDValuesViewModel; }
            set { SetProperty(ref _taskPlanningLevelIDValuesViewModel, value); }
        }

        private IPMDARCrossReferenceValuesViewModel<IPMDAR_EVTechniqueCrossReferences, EarnedValueTechnique?> _earnedValueTechniqueValuesViewModel;

        public IPMDARCrossReferenceValuesViewModel<IPMDAR_EVTechniqueCrossReferences, EarnedValueTechnique?> EarnedValueTechniqueValuesViewModel
        {
            get { return _earnedValueTechniqueValuesViewModel; }
            set { SetProperty(ref _earnedValueTechniqueValuesViewModel, value); }
        }

        private IPMDARCrossReferenceValuesViewModel<IPMDAR_ElementsOfCostCrossReferences, ElementOfCost?> _elementOfCostValuesViewModel;

        public IPMDARCrossReferenceValuesViewModel<IPMDAR_ElementsOfCostCrossReferences, ElementOfCost?> ElementOfCostValuesViewModel
        {
            get { return _elementOfCostValuesViewModel; }
            set { SetProperty(ref _elementOfCostValuesViewModel, value); }
        }

        public event Action<IDialogResult> RequestClose;

		private readonly I_IPMDAR_Settings _ipmdarSettings;
		/// <summary>
		/// Each child view model reads its part of the settings in its own constructor, so its rows
		/// already exist before this dialog opens.
		/// </summary>
		public IPMDARCrossReferencesViewModel(I_IPMDAR_Settings ipmdarSettings,
			IPMDARCrossReferenceValuesViewModel<IPMDAR_TaskSubTypeCrossReferences, IPMDARTaskSubtype?> taskSubtypeValuesVM,
			IPMDARCrossReferenceValuesViewModel<IPMDAR_TaskPlanningLevelIDCrossReferences, TaskPlanningLevelID?> taskPlannningLevelValuesIDVM,
			IPMDARCrossReferenceValuesViewModel<IPMDAR_EVTechniqueCrossReferences, EarnedValueTechnique?> evtValuesVM,
			IPMDARCrossReferenceValuesViewModel<IPMDAR_ElementsOfCostCrossReferences, ElementOfCost?> eocValuesVM)
        {
			Title = "SPD Cross References";
			_ipmdarSettings = ipmdarSettings;

			TaskSubtypeValuesViewModel = taskSubtypeValuesVM;
			TaskPlanningLevelIDValuesViewModel = taskPlannningLevelValuesIDVM;
			EarnedValueTechniqueValuesViewModel = evtValuesVM;
			ElementOfCostValuesViewModel = eocValuesVM;

			// Subscribing to its own PropertyChanged lets a change to SelectedCrossReferenceType
			// reload the value list; other property changes are ignored.
			PropertyChanged += IPMDARCrossReferenceViewModel_PropertyChanged;
		}


		private void IPMDARCrossReferenceViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedCrossReferenceType))
            {
                SetCrossReferenceValues(SelectedCrossReferenceType);
            }
        }

        /// <summary>
        /// Maps a CrossReferenceType to its enum. Any other value leaves the list unchanged.
        /// </summary>
        private void SetCrossReferenceValues(CrossReferenceType type)
        {
            switch (type)
            {
                case CrossReferenceType.TaskSubtypes:
                    PopulateCrossReferenceValues<IPMDARTaskSubtype>();
                    break;
                case CrossReferenceType.PlanningLevelID:
                    PopulateCrossReferenceValues<TaskPlanningLevelID>();
                    break;
                case CrossReferenceType.EarnedValueTechnique:
                    PopulateCrossReferenceValues<EarnedValueTechnique>();
                    break;
                case CrossReferenceType.ElementOfCost:
                    PopulateCrossReferenceValues<ElementOfCost>();
                    break;
				default:
					break;
            }
        }


        /// <summary>
        /// Adds each member in the order Enum.GetValues returns them, after whatever the collection
        /// already holds; nothing is removed here.
        /// </summary>
        private void PopulateCrossReferenceValues<T>() where T : Enum
        {
            foreach (T enm in Enum.GetValues(typeof(T)))
            {
                CrossReferenceValues.Add(enm);
            }
        }

        #region Commands

        private DelegateCommand _saveCrossReferencesCommand;

        public DelegateCommand SaveCrossReferencesCommand
            => _saveCrossReferencesCommand ?? (_saveCrossReferencesCommand = new DelegateCommand(ExecuteSaveCrossReferencesCommand));

        /// <summary>
        /// The four saves are independent, each writing to the properties of the settings object
        /// its child holds as CurrentData; nothing here stores the settings anywhere else.
        /// </summary>
        private void ExecuteSaveCrossReferencesCommand()
        {
			TaskSubtypeValuesViewModel.SavePossibilities();
			TaskPlanningLevelIDValuesViewModel.SavePossibilities();
			EarnedValueTechniqueValuesViewModel.SavePossibilities();
			ElementOfCostValuesViewModel.SavePossibilities();
			System.Windows.Forms.MessageBox.Show("Cross references have been set.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		private DelegateCommand _closeCommand;

        public DelegateCommand CloseCommand
            => _closeCommand ?? (_closeCommand = new DelegateCommand(ExecuteCloseCommand)); 
		
		void ExecuteCloseCommand()
		{
			// Passes a null result, so listeners receive no IDialogResult.
			RequestClose?.Invoke(null);
		}

		#endregion

		#region For Dialogs
		/// <summary>
		/// The dialog may always close, whether or not the save command ran.
		/// </summary>
		public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {

        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            // The opener passes the kind under the key "CrossReferenceType".
            var type = parameters.GetValue<CrossReferenceType>("CrossReferenceType");
            // Uses the enum's integer value as the tab index, so tab order follows the
            // CrossReferenceType values; for example, a type worth 2 selects the third tab.
            SelectedTabIndex = (int)type;
            // Called directly because SelectedCrossReferenceType is not set here, so the
            // PropertyChanged handler would not load the list.
            SetCrossReferenceValues(type);
            // Selects the first value, which requires the list to be non-empty after loading.
            SelectedCrossReferenceValue = CrossReferenceValues.ElementAt(0);
        }
		#endregion

	}
}
