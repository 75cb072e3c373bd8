/*
 * Holds the private state of the 14-point assessment view model: the runner, its settings and
 * results, the critical path task under test, the fields offered as exclusion flags, tree view
 * expansion flags, busy flags for analysis and export, and logging and progress services.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Tasks;
using CyraVik.Common;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using TalteRo.ScheduleHealth.DCMA;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels
{
    public partial class BRASATEC14PointAssessmentViewModel
    {
        /// <summary>
        /// The critical path test figures are kept as strings, ready for display, not as numbers to
        /// compute with.
        /// </summary>
        private string _cpliPathLength;
        private string _criticalPathTestTimeAdded;
        private string _criticalPathTestTimeDelta;
        private string _inactiveTasksScreenshot;
        private IProgressKeeper _pk;
        private bool activeProjectHasSubprojects;
        private bool areAdditionalAuditsSelected;
        private FourteenPointResult auditResults;
        private IAldeTix brasatecApp;
        private bool countsTreeViewItemExpanded;
        private string cpliPathFloat;
        private bool criticalPathSettingsTreeViewItemExpanded;
        private int criticalPathTaskID;
        private MSPSimpleTask criticalPathTaskInfo;
        private bool criticalPathTaskIsValid;
        /// <summary>
        /// An ObservableCollection, so a bound list follows additions and removals;
        /// selectedExclusionFlagField holds a single IMSPField.
        /// </summary>
        private ObservableCollection<IMSPField> exclusionFlagFields;
        private bool fourteenPointRan;
        private IFourteenPointRunner fourteenPointRunner;
        private FourteenPointSettings fourteenPointSettings;
        private int highBaselineDurationDefinition;
        private int highTotalFloatDefinition;
        private bool isAnalyzing;
        private bool isExporting;
        private bool isSettingsDialogOpen;
        private ISSILogger logger;
        private IMSPField selectedExclusionFlagField;
        private bool settingsTreeViewItemExpanded;
    }
}
