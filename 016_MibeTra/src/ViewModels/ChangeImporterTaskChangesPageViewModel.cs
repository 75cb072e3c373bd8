using MSProjectUtilities;
using Prism.Commands;
using Prism.Common;
using Prism.Regions;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using TalteRo.ChangeTracking;

namespace MibeTra.ViewModels
{
    /// <summary>
    /// ViewModel for the <see cref="Views"/> namespace updating the changes that need to be imported 
    /// </summary>
    /// <seealso cref="Prism.Mvvm.BindableBase" />
    public  partial class ChangeImporterTaskChangesPageViewModel : BRASATECChangeImporterViewModelBase, INavigationAware
    {

		private ObservableCollection<MibeTra.Models.TrackedChangeHierarchicalItem> _trackedChangeHieracrchicalItems;
        /// <summary>
        /// All child changes for the <see cref="CurrentChange"/>
        /// </summary>
        public ObservableCollection<MibeTra.Models.TrackedChangeHierarchicalItem> TrackedChangeHieracrchicalItems
        {
			get { return _trackedChangeHieracrchicalItems; }
			set { SetProperty(ref _trackedChangeHieracrchicalItems, value); }
		}

		private MibeTra.Models.TrackedChangeHierarchicalItem _currentChange;
        /// <summary>
        /// The currently selected change
        /// </summary>
        public MibeTra.Models.TrackedChangeHierarchicalItem CurrentChange
        {
			get { return _currentChange; }
			set { SetProperty(ref _currentChange, value); }
		}


        /// <summary>
        /// Initializes a new instance of the <see cref="ChangeImporterTaskChangesPageViewModel"/> class.
        /// </summary>
        /// <param name="mspHelper">The MSP helper.</param>
        /// <param name="changeImporter"></param>
        /// <param name="regionManager">The region manager.</param>
        public ChangeImporterTaskChangesPageViewModel(IMSPHelper mspHelper, IRegionManager regionManager, ISSIChangeImporter changeImporter) 
            : base(mspHelper, regionManager, changeImporter)
        {
            _trackedChangeHieracrchicalItems = new ObservableCollection<MibeTra.Models.TrackedChangeHierarchicalItem>();
        }

		public bool IsNavigationTarget(NavigationContext navigationContext)
        {
            // Always true, so Prism reuses this instance for every navigation to the page instead
            // of creating a new one.
            return true;
        }

        public void OnNavigatedFrom(NavigationContext navigationContext)
        {
            
        }
        
        public void OnNavigatedTo(NavigationContext navigationContext)
        {
            // Reads the "AllChanges" and "CurrentChange" parameters supplied by the navigating
            // caller; ToList takes a copy of the sequence at this point.
            _allChangesHierarchy = navigationContext.Parameters.GetValue<IEnumerable<MibeTra.Models.TrackedChangeHierarchicalItem>>("AllChanges").ToList();
            CurrentChange = navigationContext.Parameters.GetValue<MibeTra.Models.TrackedChangeHierarchicalItem>("CurrentChange");
            List<CyraVik.WPF.Extended.BRASATECDataGridModels.ISSIHierarchicalItem> allChildren = new List<CyraVik.WPF.Extended.BRASATECDataGridModels.ISSIHierarchicalItem>();
            // GetAllChildren fills the list passed by ref, and the result includes CurrentChange
            // itself, which is why it is filtered out below.
            MibeTra.Models.BRASATECHierarchicalItemHlper.GetAllChildren(CurrentChange, ref allChildren);

            // The existing collection is cleared first, since navigating to this page again
            // reuses the same instance.
            TrackedChangeHieracrchicalItems.Clear();
            allChildren.Where(x => x != _currentChange).ToList().ForEach(x => TrackedChangeHieracrchicalItems.Add(x as MibeTra.Models.TrackedChangeHierarchicalItem));
        }
    }
}
