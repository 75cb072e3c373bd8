/*
 * Holds the private state of DrivingPathAnalysisViewModel: message strings, display flags, the
 * selected secondary and tertiary options, and one command.
 */
using Prism.Commands;

namespace MibeTra.ViewModels
{
    public partial class DrivingPathAnalysisViewModel
    {
        private string _analysisMessage;
        private bool _isActive;
        private SecondaryPathOption _selectedSecondaryPathOption;
        private TertiaryPathOption _selectedTertiaryPathOption;
        private DelegateCommand _showAllTasksCommand;
        private bool _showPredecessors;
        private bool _showSuccessors;
        private bool _showSummaries;
        private bool _showWaterfall;
        /// <summary>
        /// Each of the three path levels keeps its own tolerance as a double, and the three are set
        /// separately.
        /// </summary>
        private double selectedPrimaryPathDrivingSlackTolerance;
        private double selectedSecondaryPathDrivingSlackTolerance;
        private double selectedTertiaryPathDrivingSlackTolerance;
        private string showPathMessage;
    }
}
