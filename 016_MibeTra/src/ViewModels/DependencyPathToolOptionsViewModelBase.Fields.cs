/*
 * Protected state for path tool option view models: the path settings, driving slack and trace log
 * field lists with the selected trace log field, output table and view names, expansion flags for
 * the logging and output groups, image strings for several path layouts, and the aggregator.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Events;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels
{
    public partial class DependencyPathToolOptionsViewModelBase<T>
    {
        protected ObservableCollection<IMSPField> _drivingSlackFields;
        protected IEventAggregator _ea;
        protected bool _isLoggingGroupExpanded;
        protected bool _isOutputGroupExpanded;
        protected string _nonSeparatedParallelPathsImage;
        protected ObservableCollection<string> _outputTables;
        protected ObservableCollection<string> _outputViews;
        protected string _pathAnalysisTabImage;
        protected T _pathSettings;
        protected IMSPField _selectedTraceLogField;
        protected string _separatedParallelPathsImage;
        protected string _summariesPathImage;
        protected ObservableCollection<IMSPField> _traceLogFields;
        protected string _waterfallPathImage;
    }
}
