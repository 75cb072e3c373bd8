/*
 * Builds the single-change page view model and removes its listeners. The constructor starts an
 * empty undo dictionary and contingency list and attaches to the host's undo or redo notice and to
 * its own property changes; Dispose detaches both.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Regions;
using CyraVik.Common.Logging;
using TalteRo.ChangeTracking;

namespace MibeTra.ViewModels
{
    public partial class ChangeImporterSingleChangePageViewModel
    {
        /// <summary>
        /// Follows the page's own property changes and the host's undo and redo, which un-accept and re-accept imported changes.
        /// </summary>
        public ChangeImporterSingleChangePageViewModel(IMSPHelper mspHelper, IRegionManager regionManager, ISSIChangeImporter changeImporter, ISSILogger logger)
            : base(mspHelper, regionManager, changeImporter)
        {
            _logger = logger;
            _undoDictionary = new Dictionary<string, IAcceptableTrackedChange>();
            _changeContingencyMessages = new ObservableCollection<ChangeContingencyMessage>();
            _prjEvents = _mspHelper.Application;
            _prjEvents.OnUndoOrRedo += Application_OnUndoOrRedo;
            PropertyChanged += SingleChangeImportViewModel_PropertyChanged;
        }

        protected virtual void Dispose(bool disposing)
        {
            // A null _prjEvents means the listeners are already removed, so a repeated Dispose
            // returns at once; the null set at the end marks this.
            if (_prjEvents == null)
                return;
            _prjEvents.OnUndoOrRedo -= Application_OnUndoOrRedo;
            PropertyChanged -= SingleChangeImportViewModel_PropertyChanged;
            _prjEvents = null;
        }
    }
}
