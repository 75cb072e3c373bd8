/*
 * Base class for the trace-tool views: it holds the region, event, dialog, settings and controller
 * services for derived view models and provides the command that runs a new trace analysis. A run
 * marks the view busy, executes the controller's analysis and highlights the first resulting path.
 * It then publishes all paths on MultiPathEvent for MultiPathViewModel and navigates to the
 * multi-path view unless DisableAutoNav is set.
 */
using System.Diagnostics;
using System.Linq;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using TalteRo.DependencyAnalysis;
using Prism.Services.Dialogs;
using Prism.Mvvm;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Effects;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Forms.ViewModels;
using System.Windows.Forms;

namespace MibeTra.ViewModels.TraceTools
{
    public abstract class TraceToolsViewModelBase : MSPDataGridViewModelBase
    {
        protected IRegionManager _regionManager;
        protected IEventAggregator _eventAggregator;
        protected IDialogService _dialogService;
        protected ITraceToolsController _traceToolsController;
        /// <summary>
        /// Protected so derived classes such as MultiPathViewModel can read the current trace
        /// options directly.
        /// </summary>
        protected ITraceToolsSettings settings;

        public ITraceToolsSettings Settings
        {
            get { return settings; }
            set { SetProperty(ref settings, value); }
        }

        /// <summary>
        /// When true, a successful run still publishes its paths but leaves navigation to the
        /// subscriber.
        /// </summary>
        bool disableAutoNav;

        public bool DisableAutoNav
        {
            get { return disableAutoNav; }
            set { SetProperty(ref disableAutoNav, value); }
        }

        public TraceToolsViewModelBase(IRegionManager regionManager, 
            IEventAggregator eventAggregator, 
            IMSPHelper mspHelper,
            IDialogService dialogService,
            ITraceToolsSettings settings,
            ITraceToolsController traceToolsController,
            ISSIExcelHelper xlHelper) : base(mspHelper, xlHelper)
        {
            _regionManager = regionManager;
            _eventAggregator = eventAggregator;
            _dialogService = dialogService;
            this.settings = settings;

            // Log fields are reloaded whenever a trace-tools view model is created, before any
            // analysis can use them.
            settings.ReloadLogFields();

            _traceToolsController = traceToolsController;

            // The command disables itself while IsBusy is true, which keeps a second run from
            // starting during the first.
            RunNewAnalysisCommand.ObservesProperty(() => IsBusy);


        }

        DelegateCommand _runNewAnalysisCommand;

        public DelegateCommand RunNewAnalysisCommand =>
            _runNewAnalysisCommand ?? (_runNewAnalysisCommand = new DelegateCommand(ExecuteRunNewAnalysisCommand, CanExecuteRunNewAnalysisCommand));

        private void ExecuteRunNewAnalysisCommand()
        {
            IsBusy = true;
            _eventAggregator.GetEvent<Events.PassIsBusyEvent>().Publish(IsBusy);

            // Paired with OptimizeEnd below, which runs and clears IsBusy even when
            // RunTraceAnalysis throws.
            _mspHelper.Optimizer.OptimizeStart(false);
            try
            {

            var sw = Stopwatch.StartNew();
            var result = _traceToolsController.RunTraceAnalysis(false);

            // An empty result is reported with the controller's message and nothing is published,
            // so the path list keeps its previous contents.
            if (result.TracePaths.Any())
            {
                // The first path is shown before subscribers receive the list; MultiPathRan
                // selects the first path of the same list.
                result.TracePaths.FirstOrDefault().ShowPath();
                sw.Stop();
                _eventAggregator.GetEvent<Models.MultiPathEvent>().Publish(result.TracePaths);
                if (!DisableAutoNav)
                {
                    _regionManager.RequestNavigate("TraceTools", nameof(Views.MultiPath));
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(result.Message, "CyraVik for Microsoft Project", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }

            

            }
            finally
            {
            _mspHelper.Optimizer.OptimizeEnd();

            IsBusy = false;
            _eventAggregator.GetEvent<Events.PassIsBusyEvent>().Publish(IsBusy);
            }
        }

        private bool CanExecuteRunNewAnalysisCommand()
        {
            return IsBusy == false;
        }
    }
}
