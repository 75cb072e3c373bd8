/*
 * Holds the private state of SyncRemoteProjectsSubprojectListViewModel. It keeps Prism's region
 * manager and event aggregator, a Project Server file browser, an ISubprojectSynchronizer, browse,
 * clear, get and post commands, an observable list of file paths, the chosen SynchronizationMethod
 * and two flags.
 */
using System.Collections.ObjectModel;
using Prism.Regions;
using Prism.Commands;
using Prism.Events;
using TalteRo.MultiProject;
using CyraVik.Common;
using MibeTra.Models;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class SyncRemoteProjectsSubprojectListViewModel
    {
        private IAldeTix _brasatecApp;
        private DelegateCommand _browseForNormalProjectsCommand;
        private DelegateCommand _browseForPWAProjectsCommand;
        private DelegateCommand _clearSubprojectsListCommand;
        private IEventAggregator _ea;
        private IProjectServerFileBrowser _enterpriseProjectFileBrowser;
        private DelegateCommand _getDataCommand;
        private bool _isProjectServer;
        private bool _isSyncing;
        private DelegateCommand _postDataCommand;
        /// <summary>
        /// Paths are plain strings in an observable list.
        /// </summary>
        private ObservableCollection<string> _projectFilePaths;
        private IRegionManager _regionManager;
        private SynchronizationMethod _selectedSyncMethod;
        private ISubprojectSynchronizer _syncer;
    }
}
