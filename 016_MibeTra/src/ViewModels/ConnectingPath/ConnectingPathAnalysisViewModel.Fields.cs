/*
 * Holds the controller, the current path, start and end task names and IDs, a go-to command and
 * two driving slack flags.
 */
using Prism.Commands;
using TalteRo.DependencyAnalysis.ConnectingPath;

namespace MibeTra.ViewModels.ConnectingPath
{
    public partial class ConnectingPathAnalysisViewModel
    {
        private ConnectingPathController _cpController;
        /// <summary>
        /// Fully qualified because, inside this namespace, ConnectingPath alone names the
        /// namespace.
        /// </summary>
        private TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath _currentConnectingPath;
        private string _endTaskName;
        private string _endTaskUID;
        private DelegateCommand<string> _goToConnectingPathPointCommand;
        private string _startTaskName;
        private string _startTaskUID;
        private bool _wasDrivingSlackFromStartCalculated;
        private bool _wasDrivingSlackToEndCalculated;
    }
}
