/*
 * Holds the single-change page's state: the change hierarchy with current and prior change, index
 * fields for moving through it, navigation and accept commands, contingency messages with their
 * index, display flags, a logger, and a string-keyed dictionary of changes for undo.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Commands;
using MibeTra.Models;
using TalteRo.ChangeTracking;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels
{
    public partial class ChangeImporterSingleChangePageViewModel
    {
        private DelegateCommand _GotoNextChangeCommand;
        private DelegateCommand _GotoPreviousChangeCommand;
        private DelegateCommand _acceptChangeCommand;
        private bool _canAcceptChange;
        private ObservableCollection<ChangeContingencyMessage> _changeContingencyMessages;
        private string _changedTask;
        private List<TrackedChangeHierarchicalItem> _changesHieracrchy;
        private int _contingencyIndex;
        private TrackedChangeHierarchicalItem _currentChange;
        private int _currentIndex;
        private string _currentIndexString;
        private DelegateCommand _gotoContingencyIndexCommand;
        /// <summary>
        /// A second contingency command whose parameter is a nullable int, beside the parameterless
        /// one above.
        /// </summary>
        private DelegateCommand<int?> _gotoContingencyIndexCommand2;
        private DelegateCommand _gotoFirstChangeCommand;
        private DelegateCommand _gotoLastChangeCommand;
        private string _indexMessage;
        private CyraVik.Common.Logging.ISSILogger _logger;
        private int _maxIndex;
        private DelegateCommand _navigateToSummaryCommand;
        private TrackedChangeHierarchicalItem _priorChange;
        private bool _showAddedTaskToolTip;
        private DelegateCommand _showChangeDescriptionWindowCommand;
        private bool _showContingencies;
        private bool _showNormalChangeDescription;
        private bool _showTask;
        private string _snapshotChangeDescriptionBeginning;
        /// <summary>
        /// Created empty in the constructor; maps a string key to an IAcceptableTrackedChange.
        /// </summary>
        private Dictionary<string, IAcceptableTrackedChange> _undoDictionary;
    }
}
