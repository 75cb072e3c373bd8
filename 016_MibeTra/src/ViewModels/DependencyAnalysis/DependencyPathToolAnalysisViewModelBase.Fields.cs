/*
 * Protected state for dependency path analysis view models: the path task list and selected task,
 * commands to show, recalculate, export to Excel and go to on double click, a path-set flag, and
 * the aggregator, region manager, logger and progress keeper.
 */
using System.Collections.ObjectModel;
using System.Windows.Input;
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common.ProgressIndication;
using CyraVik.Common.Logging;

namespace MibeTra.ViewModels.DependencyAnalysis
{
    public partial class DependencyPathToolAnalysisViewModelBase<TModel>
    {
        protected ObservableCollection<TModel> _dependencyPathTasks;
        protected DelegateCommand<MouseEventArgs> _doubleClickGoToCommand;
        protected IEventAggregator _ea;
        protected DelegateCommand _exportDependencyPathToExcelCommand;
        protected bool _isPathSet;
        protected ISSILogger _logger;
        protected IProgressKeeper _pk;
        protected DelegateCommand _recalculateDependencyPathCommand;
        protected IRegionManager _rm;
        protected TModel _selectedDependencyPathTask;
        protected DelegateCommand _showDependencyPathCommand;
    }
}
