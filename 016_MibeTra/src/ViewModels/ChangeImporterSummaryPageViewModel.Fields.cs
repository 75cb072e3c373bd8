/*
 * Holds the summary page's state: the changes to import with their hierarchical items, saved
 * fields, flags for whether import is possible and for accepting all or stepping through changes,
 * and the event aggregator, progress keeper and Excel helper.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Events;
using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.ProgressIndication;
using TalteRo.ChangeTracking;
using MibeTra.Models;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels
{
    public partial class ChangeImporterSummaryPageViewModel
    {
        private IAldeTix _brasatecApp;
        private bool _canImportChanges;
        private ImportableChanges _changesToImport;
        private IEventAggregator _eventAggregator;
        private bool _isAcceptingAllChanges;
        private bool _isSteppingThroughChanges;
        private IProgressKeeper _pk;
        private List<IMSPField> _savedFields;
        private ObservableCollection<TrackedChangeHierarchicalItem> _trackedChangeHieracrchicalItems;
        private ISSIExcelHelper _xlHelper;
    }
}
