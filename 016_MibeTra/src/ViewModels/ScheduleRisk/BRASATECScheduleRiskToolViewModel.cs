/*
 * Runs a schedule risk analysis (SRA) and a sensitivity analysis on the active Microsoft Project
 * plan through a BRASATECScheduleRiskTool, whose Settings record which task fields supply each
 * input. When the dialog opens, and on each Project window switch while it is open, the field
 * lists are rebuilt from the active project, the chosen fields are loaded from Settings, and risk
 * factor configurations are read from JSON files in a per-user folder. After that, a
 * PropertyChanged handler copies each user field choice back into Settings. Run commands fill
 * result objects and build LiveCharts data for the selected key event, and export commands write
 * those results to Excel through EPPlus or through Excel automation. Most commands share the
 * IsBusy flag, which disables them during long operations, and the handler is detached while code
 * sets properties in bulk.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using Microsoft.WindowsAPICodePack.Dialogs;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using NetOffice.ExcelApi;
using Newtonsoft.Json;
using OfficeOpenXml;
using Prism;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using LiveCharts;
using LiveCharts.Wpf;
using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms.Utilities;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
using TalteRo.RiskAssessments;
using MibeTra.Views;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Forms;

namespace MibeTra.ViewModels.ScheduleRisk
{
    /// <summary>
    /// Dialog view model built on MSPDataGridViewModelBase, which supplies _mspHelper, IsBusy and
    /// IsExporting as they are used below. As an IDialogAware, the Prism dialog service hosts it
    /// and calls OnDialogOpened when the dialog is shown and OnDialogClosed when it closes.
    /// </summary>
    public class BRASATECScheduleRiskToolViewModel : MSPDataGridViewModelBase, IDialogAware
    {
        /// <summary>
        /// Member of the IDialogAware contract; the dialog host listens to it for requests to close
        /// the window.
        /// </summary>
        public event Action<IDialogResult> RequestClose;

        /// <summary>
        /// Backing field for ScheduleRiskTool. Its Settings object is the one store that receives
        /// every chosen field, the iteration count and the risk factor list, and the same object
        /// runs both analyses.
        /// </summary>
        private BRASATECScheduleRiskTool _scheduleRiskTool;
        private readonly IAldeTix _brasatecApp;
        private readonly IProgressKeeper _pk;
        private readonly IEventAggregator _ea;
        /// <summary>
        /// Per-user folder for SRA Excel exports. Only the DirectoryInfo exists at construction;
        /// the export command creates the folder the first time it is needed.
        /// </summary>
        private readonly DirectoryInfo _sraExportsDir;
        /// <summary>
        /// Per-user folder with one JSON file per risk factor configuration. It includes
        /// Default.json, which PopulateRiskFactorConfigurations rewrites every time it runs.
        /// </summary>
        private readonly DirectoryInfo _riskFactorsConfigsDir;
        /// <summary>
        /// Last configuration applied by the Apply command. Its name pre-fills the save prompt. It
        /// stays null until a configuration is applied, and the prompt then starts empty.
        /// </summary>
        private RiskFactorConfiguration _mostRecentlyAppliedRiskFactorConfig;

        #region Public Properties
        public BRASATECScheduleRiskTool ScheduleRiskTool
        {
            get { return _scheduleRiskTool; }
            set { SetProperty(ref _scheduleRiskTool, value); }
        }
        #region Results View Properties
        // Sets the result view types configured by properties ShowSRAGraph, ShowSRATable etc.
        private ResultsViewType _selectedSRAResultsView = ResultsViewType.Combo;
        /// <summary>
        /// A change raises PropertyChanged, and the handler responds by calling
        /// SetSRAResultsViewProperties to set visibility and grid placement. SetProperty raises
        /// only when the value differs, so the initial Combo value from the field initializer does
        /// not run that method by itself.
        /// </summary>
        public ResultsViewType SelectedSRAResultsView
        {
            get { return _selectedSRAResultsView; }
            set { SetProperty(ref _selectedSRAResultsView, value); }
        }

        private ResultsViewType _selectedSensitivityResultsView;
        /// <summary>
        /// Works like SelectedSRAResultsView, but SetSensitivityResultsViewProperties acts only on
        /// Graph and Table.
        /// </summary>
        public ResultsViewType SelectedSensitivityResultsView
        {
            get { return _selectedSensitivityResultsView; }
            set { SetProperty(ref _selectedSensitivityResultsView, value); }
        }

        private ResultsExportOption _sraResultsExportOption;
        /// <summary>
        /// Picks which SRA results the export writes: Current writes a worksheet for the selected
        /// key event only, and All writes one worksheet per key event.
        /// </summary>
        public ResultsExportOption SRAResultsExportOption
        {
            get { return _sraResultsExportOption; }
            set { SetProperty(ref _sraResultsExportOption, value); }
        }

        private ResultsExportOption _sensitivityResultsExportOption;
        /// <summary>
        /// Same choice as SRAResultsExportOption, applied to the sensitivity export that runs
        /// through Excel automation.
        /// </summary>
        public ResultsExportOption SensitivityResultsExportOption
        {
            get { return _sensitivityResultsExportOption; }
            set { SetProperty(ref _sensitivityResultsExportOption, value); }
        }

        private TotalSRA_Result _sraResults;
        /// <summary>
        /// Result of the last successful SRA run. Its KeyEvents hold one result per key event, and
        /// the first is selected after each run. Its Iterations value feeds both the label and the
        /// export.
        /// </summary>
        public TotalSRA_Result SRAResults
        {
            get { return _sraResults; }
            set { SetProperty(ref _sraResults, value); }
        }

        private BRASATECChartDataSource _sraGraphData;
        /// <summary>
        /// Chart data built by SetupSRAGraph. Each rebuild assigns a new object instead of editing
        /// the existing one, so bindings see a single property change.
        /// </summary>
        public BRASATECChartDataSource SRAGraphData
        {
            get { return _sraGraphData; }
            set { SetProperty(ref _sraGraphData, value); }
        }

        private BRASATECChartDataSource _sensitivityGraphData;
        public BRASATECChartDataSource SensitivityGraphData
        {
            get { return _sensitivityGraphData; }
            set { SetProperty(ref _sensitivityGraphData, value); }
        }

        private KeyEventSRAResult _selectedSRAKeyEventResult;
        /// <summary>
        /// Setting this rebuilds the SRA chart through the PropertyChanged handler. During a run
        /// the handler is detached, so the run calls SetupSRAGraph itself.
        /// </summary>
        public KeyEventSRAResult SelectedSRAKeyEventResult
        {
            get { return _selectedSRAKeyEventResult; }
            set { SetProperty(ref _selectedSRAKeyEventResult, value); }
        }

        private string _sraIterations;
        /// <summary>
        /// Holds the raw text of the iterations input. ExecuteRunSRACommand parses and range-checks
        /// it only when a run starts, and SetSRAIterations fills it from Settings on each window
        /// activation.
        /// </summary>
        public string SRAIterations
        {
            get { return _sraIterations; }
            set { SetProperty(ref _sraIterations, value); }
        }

        private TotalSensitivityResult _sensitivityResults;
        /// <summary>
        /// Result of the last successful sensitivity run; KeyEventResults holds one entry per key
        /// event, and both the chart and the export read from it.
        /// </summary>
        public TotalSensitivityResult SensitivityResults
        {
            get { return _sensitivityResults; }
            set { SetProperty(ref _sensitivityResults, value); }
        }

        private KeyEventSensitivityResult _selectedSensitivityKeyEventResult;
        public KeyEventSensitivityResult SelectedSensitivityKeyEventResult
        {
            get { return _selectedSensitivityKeyEventResult; }
            set { SetProperty(ref _selectedSensitivityKeyEventResult, value); }
        }
        #endregion
        #region Setup Properties
        /// <summary>
        /// Text and outline code task fields. Both the risk/opportunity ID picker and the
        /// correlation code picker draw from this list.
        /// </summary>
        private ObservableCollection<IMSPField> _textAndOutlineCodeFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> TextAndOutlineCodeFields
        {
            get { return _textAndOutlineCodeFields; }
            set { SetProperty(ref _textAndOutlineCodeFields, value); }
        }

        /// <summary>
        /// PopulateFieldCollections clears and refills this same instance instead of replacing it.
        /// A None entry goes first, so the distribution mode field can be left unset.
        /// </summary>
        private ObservableCollection<IMSPField> _taskDistributionModeFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> TaskDistributionModeFields
        {
            get { return _taskDistributionModeFields; }
            set { SetProperty(ref _taskDistributionModeFields, value); }
        }

        private IMSPField _selectedRiskOrOpportunityIDField;
        public IMSPField SelectedRiskOrOpportunityIDField
        {
            get => _selectedRiskOrOpportunityIDField;
            set => SetProperty(ref _selectedRiskOrOpportunityIDField, value);
        }

        /// <summary>
        /// Task duration fields. The best-case, worst-case and risk/opportunity impact duration
        /// pickers draw from this list.
        /// </summary>
        private ObservableCollection<IMSPField> _durationFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> DurationFields
        {
            get => _durationFields;
            set => SetProperty(ref _durationFields, value);
        }

        private IMSPField _selectedBestCaseDurationField;
        public IMSPField SelectedBestCaseDurationField
        {
            get => _selectedBestCaseDurationField;
            set => SetProperty(ref _selectedBestCaseDurationField, value);
        }

        private IMSPField _selectedWorstCaseDurationField;
        public IMSPField SelectedWorstCaseDurationField
        {
            get => _selectedWorstCaseDurationField;
            set => SetProperty(ref _selectedWorstCaseDurationField, value);
        }

        /// <summary>
        /// Remaining Duration comes first, followed by every custom duration field, so the most
        /// likely duration can come from the task's own remaining duration.
        /// </summary>
        private ObservableCollection<IMSPField> _mostLikelyDurationFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> MostLikelyDurationFields
        {
            get => _mostLikelyDurationFields;
            set => SetProperty(ref _mostLikelyDurationFields, value);
        }

        private IMSPField _selectedMostLikelyDurationField;
        public IMSPField SelectedMostLikelyDurationField
        {
            get => _selectedMostLikelyDurationField;
            set => SetProperty(ref _selectedMostLikelyDurationField, value);
        }

        /// <summary>
        /// Number task fields. The probability picker and the correlation coefficient picker draw
        /// from this list.
        /// </summary>
        private ObservableCollection<IMSPField> _numberFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> NumberFields
        {
            get => _numberFields;
            set => SetProperty(ref _numberFields, value);
        }

        private IMSPField _selectedRiskOrOpportunityProbabilityNumberField;
        public IMSPField SelectedRiskOrOpportunityProbabilityNumberField
        {
            get => _selectedRiskOrOpportunityProbabilityNumberField;
            set => SetProperty(ref _selectedRiskOrOpportunityProbabilityNumberField, value);
        }

        private IMSPField _selectedRiskOrOpportunityImpactDurationField;
        public IMSPField SelectedRiskOrOpportunityImpactDurationField
        {
            get => _selectedRiskOrOpportunityImpactDurationField;
            set => SetProperty(ref _selectedRiskOrOpportunityImpactDurationField, value);
        }

        /// <summary>
        /// Flag task fields. A task marked in the chosen flag field is treated as a key event by
        /// the analyses that ScheduleRiskTool runs.
        /// </summary>
        private ObservableCollection<IMSPField> _flagFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> FlagFields
        {
            get => _flagFields;
            set => SetProperty(ref _flagFields, value);
        }

        private IMSPField _selectedKeyEventFlagField;
        public IMSPField SelectedKeyEventFlagField
        {
            get => _selectedKeyEventFlagField;
            set => SetProperty(ref _selectedKeyEventFlagField, value);
        }

        /// <summary>
        /// Number, text and outline code fields. They supply the risk factor field picker directly,
        /// and the distribution mode picker after None is put in front.
        /// </summary>
        private ObservableCollection<IMSPField> _textOutlineCodeAndNumberFields = new ObservableCollection<IMSPField>();
        public ObservableCollection<IMSPField> TextOutlineCodeAndNumberFields
        {
            get => _textOutlineCodeAndNumberFields;
            set => SetProperty(ref _textOutlineCodeAndNumberFields, value);
        }

        /// <summary>
        /// ExecuteCalculatedDurationsFromRiskFactors reads this field on each task to look up a
        /// multiplier. Its DataType decides whether risk factor IDs must be numeric.
        /// </summary>
        private IMSPField _selectedRiskFactorField;
        public IMSPField SelectedRiskFactorField
        {
            get => _selectedRiskFactorField;
            set => SetProperty(ref _selectedRiskFactorField, value);
        }

        private IMSPField _selectedDistributionModeField;
        public IMSPField SelectedDistributionModeField
        {
            get => _selectedDistributionModeField;
            set => SetProperty(ref _selectedDistributionModeField, value);
        }
        #endregion
        // SRAResultControls - These control the grid coordanates of the SRA results view controls
        #region SRAResultControls Properties
        private int _sraGraphColumn;
        /// <summary>
        /// Only SetSRAResultsViewProperties writes the graph's grid column and span. Graph view
        /// spans both columns (0, span 2), and Combo view keeps the graph in column 0 alone.
        /// </summary>
        public int SRAGraphColumn
        {
            get { return _sraGraphColumn; }
            set { SetProperty(ref _sraGraphColumn, value); }
        }

        private int _sraGraphColumnSpan;
        public int SRAGraphColumnSpan
        {
            get { return _sraGraphColumnSpan; }
            set { SetProperty(ref _sraGraphColumnSpan, value); }
        }

        private bool _showSRAGraph;
        /// <summary>
        /// Stays false until SetSRAResultsViewProperties runs for a view that includes the graph.
        /// </summary>
        public bool ShowSRAGraph
        {
            get { return _showSRAGraph; }
            set { SetProperty(ref _showSRAGraph, value); }
        }

        private int _sraTableColumn;
        /// <summary>
        /// Table view moves the table to column 0 spanning 2; Combo view puts it in column 1
        /// spanning 1, beside the graph.
        /// </summary>
        public int SRATableColumn
        {
            get { return _sraTableColumn; }
            set { SetProperty(ref _sraTableColumn, value); }
        }

        private int _sraTableColumnSpan;
        public int SRATableColumnSpan
        {
            get { return _sraTableColumnSpan; }
            set { SetProperty(ref _sraTableColumnSpan, value); }
        }

        private bool _showSRATable;
        public bool ShowSRATable
        {
            get { return _showSRATable; }
            set { SetProperty(ref _showSRATable, value); }
        }
        #endregion

        #region SensitivityResultControls Properties
        private bool _showSensitivityTornadoChart;
        /// <summary>
        /// Set only by SetSensitivityResultsViewProperties, and always as the opposite of
        /// ShowSensitivityTable in the two cases it handles.
        /// </summary>
        public bool ShowSensitivityTornadoChart
        {
            get { return _showSensitivityTornadoChart; }
            set { SetProperty(ref _showSensitivityTornadoChart, value); }
        }

        private bool _showSensitivityTable;
        public bool ShowSensitivityTable
        {
            get { return _showSensitivityTable; }
            set { SetProperty(ref _showSensitivityTable, value); }
        }
        #endregion

        // Properties that keep track whether SRA or Sensitivity Analysis has been run
        #region SRA/Sensitivity Ran Properties
        private bool _SRAHasRun;
        /// <summary>
        /// Becomes true after the first successful SRA run, and no shown code sets it back. The
        /// error paths use it to choose between restoring the pre-run label and showing earlier
        /// results again.
        /// </summary>
        public bool SRAHasRun
        {
            get { return _SRAHasRun; }
            set { SetProperty(ref _SRAHasRun, value); }
        }

        private bool _sensitivityHasRun;
        /// <summary>
        /// Becomes true after the first successful sensitivity run; the error paths use it to
        /// decide whether to restore the pre-sensitivity label.
        /// </summary>
        public bool SensitivityHasRun
        {
            get { return _sensitivityHasRun; }
            set { SetProperty(ref _sensitivityHasRun, value); }
        }
        /// <summary>
        /// Shows the iteration count of the last successful run, starting at "0" before any run. It
        /// does not follow edits to the SRAIterations input.
        /// </summary>
        private string _sraIterationsLabel = 0.ToString();
        public string SRAIterationsLabel
        {
            get { return _sraIterationsLabel; }
            set { SetProperty(ref _sraIterationsLabel, value); }
        }
        #endregion

        #region Advanced Settings/Risk Factors
        // Advanced Setup Options
        private bool _sraSpecificOptionsIsExpanded;
        public bool SRASpecificOptionsIsExpanded
        {
            get { return _sraSpecificOptionsIsExpanded; }
            set { SetProperty(ref _sraSpecificOptionsIsExpanded, value); }
        }

        // Risk Factors
        private ObservableCollection<RiskFactorConfiguration> _riskFactorConfigurations;
        /// <summary>
        /// PopulateRiskFactorConfigurations rebuilds this list from disk with the Default
        /// configuration first. The save command then edits the list in place. It is null until the
        /// dialog first opens.
        /// </summary>
        public ObservableCollection<RiskFactorConfiguration> RiskFactorConfigurations
        {
            get { return _riskFactorConfigurations; }
            set { SetProperty(ref _riskFactorConfigurations, value); }
        }

        private RiskFactorConfiguration _selectedRiskFactorConfiguration;
        /// <summary>
        /// Read only by the Apply command, which shows a message and does nothing when this is
        /// null.
        /// </summary>
        public RiskFactorConfiguration SelectedRiskFactorConfiguration
        {
            get { return _selectedRiskFactorConfiguration; }
            set { SetProperty(ref _selectedRiskFactorConfiguration, value); }
        }

        private RiskFactorMultiplier _selectedRiskFactorMultiplier;
        public RiskFactorMultiplier SelectedRiskFactorMultiper
        {
            get { return _selectedRiskFactorMultiplier; }
            set { SetProperty(ref _selectedRiskFactorMultiplier, value); }
        }
        #endregion
        #region Properties to control label visibility on SRA Results tab
        private bool _hideSRAResultsControls = true;
        /// <summary>
        /// Starts true, so the results area stays hidden until a run succeeds. Each SRA run sets it
        /// true at the start and false on success.
        /// </summary>
        public bool HideSRAResultsControls
        {
            get { return _hideSRAResultsControls; }
            set { SetProperty(ref _hideSRAResultsControls, value); }
        }

        private bool _showPreSensitivityLabel = true;
        /// <summary>
        /// Starts true and is cleared when a sensitivity run begins. It comes back only if a run
        /// fails before any sensitivity run has succeeded.
        /// </summary>
        public bool ShowPresensitivityLabel
        {
            get { return _showPreSensitivityLabel; }
            set { SetProperty(ref _showPreSensitivityLabel, value); }
        }

        private bool _showPreSRALabel = true;
        /// <summary>
        /// Starts true and is cleared when an SRA run passes input checks. It comes back only if a
        /// network error occurs before any SRA run has succeeded.
        /// </summary>
        public bool ShowPreSRALabel
        {
            get { return _showPreSRALabel; }
            set { SetProperty(ref _showPreSRALabel, value); }
        }
        #endregion
        #region Properties to control whether to show specific buttons
        private bool _canCopySRAGraph;
        /// <summary>
        /// Set false only in Table view, where no graph is visible to copy; Graph and Combo views
        /// set it true.
        /// </summary>
        public bool CanCopySRAGraph
        {
            get { return _canCopySRAGraph; }
            set { SetProperty(ref _canCopySRAGraph, value); }
        }

        private bool _lastSRAIncludedRisksAndOpps;
        /// <summary>
        /// Copies Settings.IncludeRisksAndOpportunitiesInAnalyses at each successful run. Later
        /// changes to that setting therefore do not change what the displayed results are reported
        /// to include.
        /// </summary>
        public bool LastSRAIncludedRisksAndOpps
        {
            get { return _lastSRAIncludedRisksAndOpps; }
            set { SetProperty(ref _lastSRAIncludedRisksAndOpps, value); }
        }

        private bool _showSRADetails;
        /// <summary>
        /// True only in Combo view; Graph and Table views both clear it.
        /// </summary>
        public bool ShowSRADetails
        {
            get { return _showSRADetails; }
            set { SetProperty(ref _showSRADetails, value); }
        }
        #endregion
        #region SRATable Grid Coordiantes
        private int _sraTableRow;
        /// <summary>
        /// Table view uses row 0 spanning 2, which fills the results area. Combo view uses row 1
        /// spanning 1.
        /// </summary>
        public int SRATableRow
        {
            get { return _sraTableRow; }
            set { SetProperty(ref _sraTableRow, value); }
        }

        private int _sraTableRowSpan;
        public int SRATableRowSpan
        {
            get { return _sraTableRowSpan; }
            set { SetProperty(ref _sraTableRowSpan, value); }
        }

        private Thickness _sraResultsTableBorderThickness;
        /// <summary>
        /// Values run left, top, right, bottom. Table view draws no border, and Combo view draws
        /// 1-unit left and top edges where the table meets the graph and the row above.
        /// </summary>
        public Thickness SRAResultsTableBorderThickness
        {
            get { return _sraResultsTableBorderThickness; }
            set { SetProperty(ref _sraResultsTableBorderThickness, value); }
        }
        #endregion
        #region Duration Correlation Fields
        private IMSPField _selectedCorrelationCodeField;
        /// <summary>
        /// The handler copies this choice into Settings.CorrelationCodeField; the picker draws from
        /// TextAndOutlineCodeFields.
        /// </summary>
        public IMSPField SelectedCorrelationCodeField
        {
            get => _selectedCorrelationCodeField;
            set => SetProperty(ref _selectedCorrelationCodeField, value);
        }

        private IMSPField _selectedCorrelationCoefficientField;
        /// <summary>
        /// The handler copies this choice into Settings.CorrelationCoefficientField; the picker
        /// draws from NumberFields.
        /// </summary>
        public IMSPField SelectedCorrelationCoefficientField
        {
            get => _selectedCorrelationCoefficientField;
            set => SetProperty(ref _selectedCorrelationCoefficientField, value);
        }
        #endregion
        #endregion

        #region Constructor
        /// <summary>
        /// Only stores dependencies and wires events here. Field lists, selections, configurations
        /// and iterations are loaded later in OnDialogOpened, so until then the collections are
        /// empty and RiskFactorConfigurations is null.
        /// </summary>
        public BRASATECScheduleRiskToolViewModel(IMSPHelper mspHelper, ISSIExcelHelper xlHelper, BRASATECScheduleRiskTool scheduleRiskTool,
            IAldeTix brasatecApp, IProgressKeeper pk, IEventAggregator ea) : base(mspHelper, xlHelper)
        {
            // Window title shown by the dialog host.
            Title = "BRASATEC Schedule Risk Analysis Tool";

            ScheduleRiskTool = scheduleRiskTool;
            _brasatecApp = brasatecApp;
            _pk = pk;
            _ea = ea;

            // Paths resolve to <user app data>\Exports\SRA Results and <user app
            // data>\Settings\Risk Factor Configurations. Neither folder is created here.
            _sraExportsDir = new DirectoryInfo(Path.Combine(_brasatecApp.SSIUserAppDataDirectory, "Exports", "SRA Results"));
            _riskFactorsConfigsDir = new DirectoryInfo(Path.Combine(_brasatecApp.SSIUserAppDataDirectory, "Settings", "Risk Factor Configurations"));

            #region Observing Properties for DelegateCommands
            // ObservesProperty makes each command re-check CanExecute whenever IsBusy raises
            // PropertyChanged, so buttons grey out while a run or export holds IsBusy true.
            OpenDistributionModeMapDialog.ObservesProperty(() => IsBusy);

            RunSRACommand.ObservesProperty(() => IsBusy);

            CopyGraphAsImageCommand.ObservesProperty(() => IsBusy);

            ExportSRAKeyEventResultsToExcelCommand.ObservesProperty(() => IsBusy);

            SaveRiskFactorConfigurationCommand.ObservesProperty(() => IsBusy);

            ApplySelectedRiskFactorConfiguration.ObservesProperty(() => IsBusy);

            ImportRiskFactorConfigurationCommand.ObservesProperty(() => IsBusy);

            CalculatedDurationsFromRiskFactors.ObservesProperty(() => IsBusy);

            RunSensitivityAnalysisCommand.ObservesProperty(() => IsBusy);

            ExportKeyEventSensitivityResultToExcelCommand.ObservesProperty(() => IsBusy);

            OpenDirectionalPathToolCommand.ObservesProperty(() => IsBusy);

            // The subscription lasts until OnDialogClosed. Runs and window activation detach it
            // for a while so that setting properties in bulk does not trigger chart rebuilds or
            // writes to Settings.
            PropertyChanged += BRASATECScheduleRiskToolViewModel_PropertyChanged;
            #endregion
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Routes property changes. A change of selected key event result rebuilds its chart, a
        /// change of view type repositions controls, and each Selected*Field writes its
        /// FieldConstant into the matching Settings property. The copy goes only from view model to
        /// Settings; SetSelectedFields does the reverse with this handler detached, so loading
        /// never writes back.
        /// </summary>
        private void BRASATECScheduleRiskToolViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Compared by literal property name, so renaming any of these properties also needs
            // the matching string changed here.
            if (e.PropertyName == "SelectedSRAKeyEventResult")
            {
                SetupSRAGraph();
            }
            if (e.PropertyName == "SelectedSensitivityKeyEventResult")
            {
                SetupSensitivtyGraph();
            }
            if (e.PropertyName == "SelectedSRAResultsView")
            {
                SetSRAResultsViewProperties();
            }
            if (e.PropertyName == "SelectedSensitivityResultsView")
            {
                SetSensitivityResultsViewProperties();
            }

            #region Setup Properties Setters
            if (e.PropertyName == "SelectedRiskFactorField")
            {
                ScheduleRiskTool.Settings.RiskFactorField = SelectedRiskFactorField.FieldConstant;
            }
            if (e.PropertyName == "SelectedKeyEventFlagField")
            {
                ScheduleRiskTool.Settings.KeyEventFlagField = SelectedKeyEventFlagField.FieldConstant;
            }
            if (e.PropertyName == "SelectedBestCaseDurationField")
            {
                ScheduleRiskTool.Settings.BestCaseDurationField = SelectedBestCaseDurationField.FieldConstant;
            }
            if (e.PropertyName == "SelectedWorstCaseDurationField")
            {
                ScheduleRiskTool.Settings.WorstCaseDurationField = SelectedWorstCaseDurationField.FieldConstant;
            }
            if (e.PropertyName == "SelectedMostLikelyDurationField")
            {
                ScheduleRiskTool.Settings.MostLikelyDurationField = SelectedMostLikelyDurationField.FieldConstant;
            }
            if (e.PropertyName == "SelectedDistributionModeField")
            {
                ScheduleRiskTool.Settings.DistributionModeField = SelectedDistributionModeField.FieldConstant;
            }
            if (e.PropertyName == "SelectedRiskOrOpportunityIDField")
            {
                ScheduleRiskTool.Settings.RO_IDField = SelectedRiskOrOpportunityIDField.FieldConstant;
            }
            if (e.PropertyName == "SelectedRiskOrOpportunityImpactDurationField")
            {
                ScheduleRiskTool.Settings.RO_ImpactDurationField = SelectedRiskOrOpportunityImpactDurationField.FieldConstant;
            }
            if (e.PropertyName == "SelectedRiskOrOpportunityProbabilityNumberField")
            {
                ScheduleRiskTool.Settings.RO_ProbabilityField = SelectedRiskOrOpportunityProbabilityNumberField.FieldConstant;
            }
            if (e.PropertyName == "SelectedCorrelationCodeField")
            {
                ScheduleRiskTool.Settings.CorrelationCodeField = SelectedCorrelationCodeField.FieldConstant;
            }
            if (e.PropertyName == "SelectedCorrelationCoefficientField")
            {
                ScheduleRiskTool.Settings.CorrelationCoefficientField = SelectedCorrelationCoefficientField.FieldConstant;
            }
            #endregion
        }

        #region Init Methods
        /// <summary>
        /// Queries _mspHelper.Fields for task fields of each data type. It runs right after
        /// RefreshCustomFields in the window-activation handler. Most lists are replaced by new
        /// instances, which raises PropertyChanged for each, while TaskDistributionModeFields is
        /// cleared in place.
        /// </summary>
        private void PopulateFieldCollections()
        {
            // Flag Fields
            FlagFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag,
                PjFieldType.pjTask));

            DurationFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration,
                PjFieldType.pjTask));

            MostLikelyDurationFields = new ObservableCollection<IMSPField>();
            // Remaining Duration is put before the custom duration fields, so it sits at the top
            // of the most likely duration picker.
            MostLikelyDurationFields.Add(_mspHelper.Fields.GetMSPField(PjField.pjTaskRemainingDuration));
            MostLikelyDurationFields.AddRange(DurationFields);

            NumberFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number,
                PjFieldType.pjTask));

            #region Text Fields
            // One query over three data types; this list feeds the risk factor picker and, further
            // below, the distribution mode list.
            TextOutlineCodeAndNumberFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(new HashSet<MSPFieldDataType>()
            {
                MSPFieldDataType.Number,
                MSPFieldDataType.Text,
                MSPFieldDataType.OutlineCode
            }, PjFieldType.pjTask));
            #endregion
            #region Text and Outline Code Fields
            TextAndOutlineCodeFields = new ObservableCollection<IMSPField>(_mspHelper.Fields.GetMSPFields(new HashSet<MSPFieldDataType>()
            {
                MSPFieldDataType.Text,
                MSPFieldDataType.OutlineCode
            }, PjFieldType.pjTask));
            #endregion
            #region Task Distribution Mode Fields
            // Cleared in place instead of reassigned, so the view keeps its binding to the same
            // collection instance.
            TaskDistributionModeFields.Clear();
            TaskDistributionModeFields.Add(MSPField.NoneField());
            TaskDistributionModeFields.AddRange(TextOutlineCodeAndNumberFields);
            #endregion
        }

        /// <summary>
        /// Looks up each stored Settings field constant in the list shown by the matching picker,
        /// so PopulateFieldCollections must run first. FirstOrDefault gives null when the stored
        /// constant is not in that list, for example a field whose data type is not among those
        /// listed, and the picker is then left empty.
        /// </summary>
        private void SetSelectedFields()
        {
            SelectedKeyEventFlagField = FlagFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.KeyEventFlagField);
            SelectedBestCaseDurationField = DurationFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.BestCaseDurationField);
            SelectedWorstCaseDurationField = DurationFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.WorstCaseDurationField);
            SelectedRiskOrOpportunityIDField = TextAndOutlineCodeFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.RO_IDField);
            SelectedRiskOrOpportunityImpactDurationField = DurationFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.RO_ImpactDurationField);
            SelectedRiskOrOpportunityProbabilityNumberField = NumberFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.RO_ProbabilityField);
            SelectedMostLikelyDurationField = MostLikelyDurationFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.MostLikelyDurationField);
            // Settings.DistributionModeField matches the None entry when it holds None's field
            // constant; otherwise it matches one of the number, text or outline code fields.
            SelectedDistributionModeField = TaskDistributionModeFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.DistributionModeField);
            SelectedRiskFactorField = TextOutlineCodeAndNumberFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.RiskFactorField);
            SelectedCorrelationCodeField = TextAndOutlineCodeFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.CorrelationCodeField);
            SelectedCorrelationCoefficientField = NumberFields.FirstOrDefault(f => f.FieldConstant == ScheduleRiskTool.Settings.CorrelationCoefficientField);
        }

        /// <summary>
        /// Sets visibility and grid placement for the three SRA layouts. Graph view puts the graph
        /// alone across columns 0–1. Table view puts the table across rows 0–1 and columns 0–1 with
        /// no border. Combo view puts the graph in column 0 and the table in column 1, row 1, with
        /// the details panel shown.
        /// </summary>
        private void SetSRAResultsViewProperties()
        {
            switch (SelectedSRAResultsView)
            {
                // The table coordinates are left untouched because the table is hidden in this
                // view.
                case ResultsViewType.Graph:
                    ShowSRAGraph = true;
                    ShowSRATable = false;
                    ShowSRADetails = false;
                    SRAGraphColumn = 0;
                    SRAGraphColumnSpan = 2;
                    CanCopySRAGraph = true;
                    break;
                case ResultsViewType.Table:
                    ShowSRAGraph = false;
                    ShowSRATable = true;
                    ShowSRADetails = false;
                    SRATableRow = 0;
                    SRATableRowSpan = 2;
                    SRATableColumn = 0;
                    SRATableColumnSpan = 2;
                    SRAResultsTableBorderThickness = new Thickness(0, 0, 0, 0);
                    CanCopySRAGraph = false;
                    break;
                case ResultsViewType.Combo:
                    ShowSRAGraph = true;
                    ShowSRATable = true;
                    ShowSRADetails = true;
                    SRATableRow = 1;
                    SRATableRowSpan = 1;
                    SRAResultsTableBorderThickness = new Thickness(1, 1, 0, 0);
                    SRAGraphColumn = 0;
                    SRAGraphColumnSpan = 1;
                    SRATableColumn = 1;
                    SRATableColumnSpan = 1;
                    CanCopySRAGraph = true;
                    break;
            }
        }

        /// <summary>
        /// Only Graph and Table are handled. Any other value, Combo included, leaves both flags as
        /// they were.
        /// </summary>
        private void SetSensitivityResultsViewProperties()
        {
            switch (SelectedSensitivityResultsView)
            {
                case ResultsViewType.Graph:
                    ShowSensitivityTornadoChart = true;
                    ShowSensitivityTable = false;
                    break;
                case ResultsViewType.Table:
                    ShowSensitivityTornadoChart = false;
                    ShowSensitivityTable = true;
                    break;
            }
        }
        #endregion

        #region SRA Results Commands

        private DelegateCommand _runSRACommand;
        /// <summary>
        /// Created on first access and reused afterwards; CanExecuteRunSRACommand disables it while
        /// IsBusy is true.
        /// </summary>
        public DelegateCommand RunSRACommand => _runSRACommand ?? (_runSRACommand = new DelegateCommand(ExecuteRunSRACommand, CanExecuteRunSRACommand));

        /// <summary>
        /// Checks the iteration text, stores the count in Settings, then runs the analysis inside a
        /// Project optimizer bracket with IsBusy set. On success it selects the first key event,
        /// draws its chart and shows the results. Both exception paths still reach the cleanup
        /// steps after the try/catch.
        /// </summary>
        private void ExecuteRunSRACommand()
        {
            int iterations;
            // TryParse fails on non-numeric text and on values outside the int range. With the
            // default integer style, "2,000" also fails because group separators are not allowed.
            if (!int.TryParse(SRAIterations, out iterations))
            {
                System.Windows.Forms.MessageBox.Show("Please enter a valid number of iterations.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Accepted counts run from 1 to 1,000,000, both ends inclusive; 0 is stopped here and
            // 1,000,001 by the next check.
            if (iterations < 1)
            {
                System.Windows.Forms.MessageBox.Show("The entered number of iterations must be greater than 0. " +
                    "Please change the entered number of iterations and try again", "BRASATEC Tools", 
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (iterations > 1000000)
            {
                System.Windows.Forms.MessageBox.Show("The entered number of iterations must be lower than 1,000,000. " +
                    "Please change the entered number of iterations and try again", "BRASATEC Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // Stored before the run starts, so SetSRAIterations restores this value on the next
            // window activation even if the run fails.
            ScheduleRiskTool.Settings.SRAIterations = iterations;

            ShowPreSRALabel = false;

            HideSRAResultsControls = true;

            IsBusy = true;

            // OptimizeStart is paired with OptimizeEnd after the try/catch, and both catch blocks
            // fall through to it.
            _mspHelper.Optimizer.OptimizeStart();

            // Detached so that assigning SelectedSRAKeyEventResult below does not also rebuild the
            // chart through the handler; SetupSRAGraph is called explicitly instead.
            PropertyChanged -= BRASATECScheduleRiskToolViewModel_PropertyChanged;
            try
            {
                SRAResults = ScheduleRiskTool.RunScheduleRiskAssessment(_mspHelper.Application.ActiveProject, iterations);
                SelectedSRAKeyEventResult = SRAResults.KeyEvents[0];
                SetupSRAGraph();
                // Taken from the result instead of from the input text, so the label reports what
                // the run actually used.
                SRAIterationsLabel = SRAResults.Iterations.ToString();
                LastSRAIncludedRisksAndOpps = ScheduleRiskTool.Settings.IncludeRisksAndOpportunitiesInAnalyses;
                _mspHelper.Application.ActiveProject.ShowAll();
                HideSRAResultsControls = false;
                SRAHasRun = true;
            }
            catch (RiskAnalysisNetworkException e)
            {
                if (!SRAHasRun)
                {
                    ShowPreSRALabel = true;
                    HideSRAResultsControls = true;
                }
                else
                {
                    HideSRAResultsControls = false;
                }
                System.Windows.Forms.MessageBox.Show(e.Message, "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            catch (Exception e)
            {
                // Any other failure is logged with its stack trace and reported through a message
                // box.
                if (!SRAHasRun)
                {
                    HideSRAResultsControls = true;
                }
                _brasatecApp.Logger.Log(e.Message);
                _brasatecApp.Logger.Log(e.StackTrace);
                System.Windows.Forms.MessageBox.Show("An error occured while running the SRA. Please see the log for details. " +
                    "Logs can be accessed by clicking the \"Open Logs Folder\" button in the BRASATEC Tools Help menu.", "BRASATEC Tools", 
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // Reattached and cleaned up after both success and caught failures, in the reverse
            // order of setup.
            PropertyChanged += BRASATECScheduleRiskToolViewModel_PropertyChanged;
            _mspHelper.Optimizer.OptimizeEnd();
            IsBusy = false;
        }

        /// <summary>
        /// Builds a histogram of occurrence percentage per hit date (bars, left axis) and a
        /// cumulative percentage line (right axis) for SelectedSRAKeyEventResult. Percentages
        /// arrive as fractions and are multiplied by 100. With no selection, the chart is empty
        /// with a 0–5 left axis.
        /// </summary>
        private void SetupSRAGraph()
        {
            List<DateTime> hitDates = new List<DateTime>();

            ColumnSeries barsSeries = new ColumnSeries()
            {
                Title = "Occurance %",
                Values = new ChartValues<double>()
            };
            LineSeries lineSeries = new LineSeries()
            {
                Title = "Cumulative %",
                Values = new ChartValues<double>()
            };

            Func<DateTime, string> dateTimeFormatter = x => x.ToString("MM/dd/yyyy");

            // The left axis max starts at 5 for the empty chart. With a selection it starts at 1
            // and rises to the ceiling of the largest bar.
            int leftAxisMax = 5;

            if (SelectedSRAKeyEventResult != null)
            {
                leftAxisMax = 1;
                foreach (var hitDateInfo in SelectedSRAKeyEventResult.HitDatesInfo)
                {
                    hitDates.Add(hitDateInfo.HitDate);
                    var occuranceValue = hitDateInfo.OccurancePercentage * 100;
                    barsSeries.Values.Add(occuranceValue);
                    lineSeries.Values.Add(hitDateInfo.CumulativePercentage * 100);
                    // Example: bars of 3.1, 7.2 and 5.0 percent raise the max to ceil(7.2) = 8.
                    if (occuranceValue > leftAxisMax)
                    {
                        leftAxisMax = (int)Math.Ceiling(occuranceValue);
                    }
                }
            }

            var xAxis = BRASATECAxisDefinition.CreateXAxisFromData(hitDates.ToArray(), string.Empty, 135, dateTimeFormatter);
            int interval;
            // Snaps the max to a round top with a tick interval. A max of 8 stays 8 with interval
            // 1, 18 becomes 20 with interval 2, 43 becomes 50 with interval 5, and anything above
            // 90 becomes 100 with interval 10.
            if (leftAxisMax <= 15)
            {
                interval = 1;
            }
            else if (leftAxisMax <= 20)
            {
                leftAxisMax = 20;
                interval = 2;
            }
            else if (leftAxisMax <= 30)
            {
                leftAxisMax = 30;
                interval = 1;
            }
            else if (leftAxisMax <= 40)
            {
                leftAxisMax = 40;
                interval = 4;
            }
            else if (leftAxisMax <= 50)
            {
                leftAxisMax = 50;
                interval = 5;
            }
            else if (leftAxisMax <= 60)
            {
                leftAxisMax = 60;
                interval = 5;
            }
            else if (leftAxisMax <= 70)
            {
                leftAxisMax = 70;
                interval = 5;
            }
            else if (leftAxisMax <= 80)
            {
                leftAxisMax = 80;
                interval = 5;
            }
            else if (leftAxisMax <= 90)
            {
                leftAxisMax = 90;
                interval = 5;
            }
            else
            {
                leftAxisMax = 100;
                interval = 10;
            }
            var yLeftAxis = BRASATECAxisDefinition.CreateYLeftAxisFromData(barsSeries, 0, leftAxisMax, interval);
            // The cumulative axis is fixed at 0–100 in steps of 10, whatever the data.
            var yRightAxis = BRASATECAxisDefinition.CreateYRightAxisFromData(lineSeries, 0, 100, 10);

            // A new chart object is assigned, so the view receives one property change for the
            // whole rebuild.
            SRAGraphData = BRASATECChartDataSource.NewFromAxesDefinitions(xAxis, yLeftAxis, yRightAxis);
        }

        private bool CanExecuteRunSRACommand()
        {
            return !IsBusy;
        }
        #region Copy Graph as Image
        private DelegateCommand<IControlCaptureService> _copyGraphAsImageCommand;
        public DelegateCommand<IControlCaptureService> CopyGraphAsImageCommand => _copyGraphAsImageCommand
            ?? (_copyGraphAsImageCommand = new DelegateCommand<IControlCaptureService>(ExecuteCopyImageCommand));

        /// <summary>
        /// The view passes in the capture service as the command parameter. The confirmation
        /// appears after CopyAsImage returns.
        /// </summary>
        private void ExecuteCopyImageCommand(IControlCaptureService parameter)
        {
            parameter.CopyAsImage(parameter);
            System.Windows.Forms.MessageBox.Show("Image copied to clipboard!", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
        #endregion
        #region Export SRA results
        private DelegateCommand _exportSRAKeyEventResultsToExcelCommand;
        public DelegateCommand ExportSRAKeyEventResultsToExcelCommand =>
            _exportSRAKeyEventResultsToExcelCommand ?? (_exportSRAKeyEventResultsToExcelCommand = new DelegateCommand(ExecuteExportSRAKeyEventResultsToExcelCommand,
                CanExecuteExportSRAKeyEventResultsToExcelCommand));

        /// <summary>
        /// Writes SRA results to a timestamped .xlsx file in _sraExportsDir using EPPlus, then
        /// opens it. IsExporting covers the whole operation, and failures inside the package block
        /// are logged and reported instead of thrown.
        /// </summary>
        private void ExecuteExportSRAKeyEventResultsToExcelCommand()
        {
            IsExporting = true;
            var projectFileName = FileHelper.GetFileNameWithoutExtension(_mspHelper.Application.ActiveProject.Name, ".mpp");
            // Dots left in the project name become underscores, so a name like "Plan.v2" becomes
            // "Plan_v2" and the only dot in the file name is the one before xlsx.
            projectFileName = projectFileName.Replace('.', '_');
            // Date and time parts are not zero-padded, so a month of 3 shows as "3". The name
            // changes every second, so only exports within the same second share a file name.
            string fileName = $"{projectFileName}_SRA_Results_" +
                    $"{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day}_{DateTime.Now.Hour}-{DateTime.Now.Minute}-{DateTime.Now.Second}.xlsx";
            var file = new FileInfo(Path.Combine(_sraExportsDir.FullName, fileName));

            // A file of the same name is deleted first, so EPPlus starts a new package instead of
            // opening the existing workbook.
            if (file.Exists)
            {
                file.Delete();
            }

            if (!file.Directory.Exists)
            {
                file.Directory.Create();
            }

            // Disposing the package at the end of the using block releases it after Save.
            // Process.Start then opens the saved file with the application associated with .xlsx.
            using (var excelPackage = new ExcelPackage(file))
            {
                try
                {
                    // Both options pass the run's iteration count to each worksheet. Current
                    // writes only the selected key event, and All writes one worksheet per key
                    // event in list order.
                    if (SRAResultsExportOption == ResultsExportOption.Current)
                    {
                        SelectedSRAKeyEventResult.AddSRAWorksheetToPackage(excelPackage, SRAResults.Iterations);
                    }
                    else if (SRAResultsExportOption == ResultsExportOption.All)
                    {
                        foreach (var keyEvent in SRAResults.KeyEvents)
                        {
                            keyEvent.AddSRAWorksheetToPackage(excelPackage, SRAResults.Iterations);
                        }
                    }

                    excelPackage.Save();
                    Process.Start(file.FullName);
                }
                catch (Exception e)
                {
                    _brasatecApp.Logger.Log(e.Message);
                    _brasatecApp.Logger.Log(e.StackTrace);
                    System.Windows.Forms.MessageBox.Show("An error occured while exporting SRA results. Please see the log for details. " +
                        "Logs can be accessed by clicking the \"Open Logs Folder\" button in the BRASATEC Tools Help menu.", "BRASATEC Tools",
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            IsExporting = false;
        }

        private bool CanExecuteExportSRAKeyEventResultsToExcelCommand()
        {
            return !IsBusy;
        }
        #endregion
        #endregion

        #region Advanced Settings - Risk Factors Configurations
        #region Save Configuration
        private DelegateCommand _saveRiskFactorConfigurationCommand;
        public DelegateCommand SaveRiskFactorConfigurationCommand =>
            _saveRiskFactorConfigurationCommand ?? (_saveRiskFactorConfigurationCommand = new DelegateCommand(ExecuteSaveRiskFactorConfigurationCommand,
                CanExecuteSaveRiskFactorConfigurationCommand));

        /// <summary>
        /// Saves the current Settings multipliers as a named configuration. The prompt is
        /// pre-filled with the last applied configuration's name. After saving, any list entry with
        /// exactly that name is replaced by the new one.
        /// </summary>
        private void ExecuteSaveRiskFactorConfigurationCommand()
        {
            string defaultFileName = string.Empty;
            if (_mostRecentlyAppliedRiskFactorConfig != null && _mostRecentlyAppliedRiskFactorConfig.Name != null)
            {
                defaultFileName = _mostRecentlyAppliedRiskFactorConfig.Name;
            }
            // Path.GetInvalidPathChars() is handed to the input box along with the default name;
            // the final false is the box's own option.
            var input = SSIInputBox.Show("Save Risk Factor Configuration", "Enter a name for this risk factor configuration",
                defaultFileName, Path.GetInvalidPathChars(), false);
            if (!input.OK)
            {
                return;
            }
            // The check trims and ignores case, so " DEFAULT " is rejected as well. The Default
            // entry is rebuilt from RiskFactorConfiguration.Default() every time configurations
            // are repopulated, so its name is kept for that entry only.
            if (input.UserInput.Trim().Equals("default", StringComparison.OrdinalIgnoreCase))
            {
                System.Windows.Forms.MessageBox.Show("'Default' cannot be used as the name for a configuration.", "BRASATEC Tools", 
                    System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // ToList makes a new list, but it holds the same multiplier objects that Settings
            // holds. Later edits to a multiplier are therefore seen by this in-memory
            // configuration, though not by the saved file.
            var currentRiskFactors = new RiskFactorConfiguration()
            {
                RiskFactorMultipliers = ScheduleRiskTool.Settings.RiskFactorMultipliers.ToList(),
                DirectoryLocation = _riskFactorsConfigsDir.FullName
            };
            currentRiskFactors.SaveAs(input.UserInput);
            // Walks backwards so RemoveAt does not shift unvisited items. The match is exact and
            // case-sensitive against the untrimmed input.
            for (int i = RiskFactorConfigurations.Count - 1; i >= 0; i--)
            {
                if (RiskFactorConfigurations[i].Name == input.UserInput)
                {
                    RiskFactorConfigurations.RemoveAt(i);
                }
            }
            // The new entry goes to the end of the list. The order is sorted again only when
            // PopulateRiskFactorConfigurations next reloads from disk.
            RiskFactorConfigurations.Add(currentRiskFactors);
            System.Windows.Forms.MessageBox.Show("Configuration saved!", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private bool CanExecuteSaveRiskFactorConfigurationCommand()
        {
            return !IsBusy;
        }
        #endregion
        #region Apply Configuration
        private DelegateCommand _applySelectedRiskFactorConfiguration;
        public DelegateCommand ApplySelectedRiskFactorConfiguration =>
            _applySelectedRiskFactorConfiguration ?? (_applySelectedRiskFactorConfiguration = new DelegateCommand(ExecuteApplySelectedRiskFactorConfiguration,
                CanExecuteApplySelectedRiskFactorConfiguration));

        /// <summary>
        /// Copies the selected configuration's multipliers into a new ObservableCollection on
        /// Settings and records the configuration for the save prompt. The new collection holds the
        /// same multiplier objects, so editing them afterwards also changes the loaded
        /// configuration in memory.
        /// </summary>
        private void ExecuteApplySelectedRiskFactorConfiguration()
        {
            if (SelectedRiskFactorConfiguration == null)
            {
                System.Windows.Forms.MessageBox.Show("Please select a risk factor configuration to apply.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            ScheduleRiskTool.Settings.RiskFactorMultipliers = new ObservableCollection<RiskFactorMultiplier>(SelectedRiskFactorConfiguration.RiskFactorMultipliers);
            _mostRecentlyAppliedRiskFactorConfig = SelectedRiskFactorConfiguration;
            System.Windows.Forms.MessageBox.Show($"Risk factor configuration '{SelectedRiskFactorConfiguration.Name}' applied.", "BRASATEC Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private bool CanExecuteApplySelectedRiskFactorConfiguration()
        {
            return !IsBusy;
        }
        #endregion
        #region Open Configurations Directory
        private DelegateCommand _openRiskFactorConfigurationsDirectory;
        public DelegateCommand OpenRiskFactorConfigurationsDirectory =>
            _openRiskFactorConfigurationsDirectory ?? (_openRiskFactorConfigurationsDirectory = new DelegateCommand(ExecuteOpenRiskFactorConfigurationsDirectory,
                CanExecuteOpenRiskFactorConfigurationsDirectory));

        /// <summary>
        /// Creates the configurations folder if needed and hands its path to Process.Start, which
        /// opens it with the Windows shell.
        /// </summary>
        private void ExecuteOpenRiskFactorConfigurationsDirectory()
        {
            if (!_riskFactorsConfigsDir.Exists)
            {
                _riskFactorsConfigsDir.Create();
            }
            Process.Start(_riskFactorsConfigsDir.FullName);
        }

        private bool CanExecuteOpenRiskFactorConfigurationsDirectory()
        {
            return !IsBusy;
        }
        #endregion
        #region Import Configuration
        private DelegateCommand _importRiskFactorConfigurationCommand;
        public DelegateCommand ImportRiskFactorConfigurationCommand =>
            _importRiskFactorConfigurationCommand ?? (_importRiskFactorConfigurationCommand = new DelegateCommand(ExecuteImportRiskFactorConfigurationCommand,
                CanExecuteImportRiskFactorConfigurationCommand));

        /// <summary>
        /// Checks that the chosen file deserializes as a RiskFactorConfiguration and discards the
        /// result. If the file is outside the configurations folder, it copies the file in,
        /// overwriting any file of the same name. Then it reloads the whole list from disk, where
        /// the configuration takes its name from the file name.
        /// </summary>
        private void ExecuteImportRiskFactorConfigurationCommand()
        {
            string filePath = FileHelper.BrowseForJSONFile("Please select a Risk Factor Configuration json file.");
            if (string.IsNullOrWhiteSpace(filePath))
            {
                return;
            }
            FileInfo file = new FileInfo(filePath);
            try
            {
                JsonConvert.DeserializeObject<RiskFactorConfiguration>(File.ReadAllText(filePath));
            }
            catch (Exception)
            {
                System.Windows.Forms.MessageBox.Show("The file you selected is not a valid Risk Factor Configuration file.", 
                    "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // A file already inside the configurations folder is not copied; the reload alone
            // picks it up.
            if (file.Directory.FullName != _riskFactorsConfigsDir.FullName)
            {
                string fileName = FileHelper.GetFileNameWithoutFilePath(filePath);
                try
                {
                    File.Copy(filePath, Path.Combine(_riskFactorsConfigsDir.FullName, fileName), true);
                }
                catch (Exception)
                {
                    System.Windows.Forms.MessageBox.Show("The file you selected could not be copied into the Settings directory.", 
                        "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }
            // Reloading from disk also regenerates Default.json, the same as when the window is
            // activated.
            PopulateRiskFactorConfigurations();
        }

        private bool CanExecuteImportRiskFactorConfigurationCommand()
        {
            return !IsBusy;
        }
        #endregion
        #region Calculate durations
        private DelegateCommand _calculateDurationsFromRiskFactors;
        public DelegateCommand CalculatedDurationsFromRiskFactors => 
            _calculateDurationsFromRiskFactors 
            ?? (_calculateDurationsFromRiskFactors = new DelegateCommand(
                ExecuteCalculatedDurationsFromRiskFactors, CanExecuteCalculatedDurationsFromRiskFactors));



        /// <summary>
        /// Fills best-case and worst-case duration fields by multiplying each matching task's
        /// remaining duration by its risk factor's multipliers. Each check stops with a message
        /// before anything in the project changes, and IsBusy and the optimizer are set only after
        /// every check passes.
        /// </summary>
        private void ExecuteCalculatedDurationsFromRiskFactors()
        {
            if (ScheduleRiskTool.Settings.RiskFactorMultipliers.Count == 0)
            {
                System.Windows.Forms.MessageBox.Show("There are no risk factors defined. Durations cannot be calculated. " +
                    "Please add some risk factors and try again.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Applies only when the risk factor field is a Number field; every RiskFactorID must
            // then parse as a double. Task values are still matched to IDs by exact text below.
            if (SelectedRiskFactorField.DataType == MSPFieldDataType.Number &&
                ScheduleRiskTool.Settings.RiskFactorMultipliers.Any(x => !double.TryParse(x.RiskFactorID, out double multiplier)))
            {
                System.Windows.Forms.MessageBox.Show("The selected Risk Factor ID field is a number field but some of the Risk Factor IDs entered in the table are non-numeric. " +
                    "Please correct this and try again.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Multipliers are held as strings. All of them must parse here, or the double.Parse
            // calls below would throw.
            if (ScheduleRiskTool.Settings.RiskFactorMultipliers.Any(x => !double.TryParse(x.BestCaseMultiplier, out double multiplier) || 
                !double.TryParse(x.WorstCaseMultiplier, out double multiplier2)))
            {
                System.Windows.Forms.MessageBox.Show("One or more risk factor multipliers are not valid numbers. " +
                    "Durations cannot be calcuated. Please make risk factor multipliers valid numbers and try again", "BRASATEC Tools", 
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Rejects a best-case multiplier above 1; exactly 1 passes. The next check rejects a
            // worst-case multiplier below 1, and again 1 passes.
            if (ScheduleRiskTool.Settings.RiskFactorMultipliers.Any(x => double.Parse(x.BestCaseMultiplier) > 1))
            {
                System.Windows.Forms.MessageBox.Show("Best-Case multipliers must always be less than 1. Please adjust and try again.", "BRASATEC Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (ScheduleRiskTool.Settings.RiskFactorMultipliers.Any(x => double.Parse(x.WorstCaseMultiplier) < 1))
            {
                System.Windows.Forms.MessageBox.Show("Worst-Case multipliers must always be greater than 1. Please adjust and try again.", "BRASATEC Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Both target fields are checked before any task is touched, so an unwritable field
            // cannot leave a partial update.
            if (!_mspHelper.Application.ActiveProject.IsFieldWritable(ScheduleRiskTool.Settings.BestCaseDurationField, true) ||
                !_mspHelper.Application.ActiveProject.IsFieldWritable(ScheduleRiskTool.Settings.WorstCaseDurationField, true))
            {
                System.Windows.Forms.MessageBox.Show("The Best-Case or Worst-Case duration fields chosen are not writable. Please change your selections to fields " +
                    "that can be written into on the Setup tab of this tool.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            IsBusy = true;
            _mspHelper.Optimizer.OptimizeStart();
            // Settings.RiskFactorCalulationOption is cast to OperationOption, and that value
            // selects which tasks of the active project GetTaskArray returns.
            var taskArray = MSPTaskUtilities.GetTaskArray(_mspHelper.Application.ActiveProject, (OperationOption)ScheduleRiskTool.Settings.RiskFactorCalulationOption);
            try
            {
                foreach (var task in taskArray)
                {
                    var riskFactorVal = task.GetField(ScheduleRiskTool.Settings.RiskFactorField);
                    // Blank values are skipped. A task is processed only when its field text
                    // exactly equals some RiskFactorID, and when IDs repeat, First takes the
                    // earliest.
                    if (!string.IsNullOrWhiteSpace(riskFactorVal) &&
                        ScheduleRiskTool.Settings.RiskFactorMultipliers.Select(x => x.RiskFactorID).Contains(riskFactorVal))
                    {
                        var riskFactorMultiplier = ScheduleRiskTool.Settings.RiskFactorMultipliers.First(x => x.RiskFactorID == riskFactorVal);
                        var durationString = task.GetField(PjField.pjTaskRemainingDuration);
                        // The regex keeps the leading number of the remaining duration text: "12.5
                        // days" gives 12.5 and the unit is dropped. Text with no leading digit
                        // gives an empty match, double.Parse throws, and the catch below ends the
                        // loop; tasks already processed keep their new values.
                        var duration = double.Parse(Regex.Match(durationString, @"^\d+(\.\d+)?").Value);

                        // calculate the values
                        var bestCaseDuration = Math.Round(duration * double.Parse(riskFactorMultiplier.BestCaseMultiplier), 2);
                        // Example: a duration of 12.5 with multipliers 0.8 and 1.3 gives 10 and
                        // 16.25, each rounded to 2 decimals.
                        var worstCaseDuration = Math.Round(duration * double.Parse(riskFactorMultiplier.WorstCaseMultiplier), 2);

                        // round if checkbox is selected
                        if (ScheduleRiskTool.Settings.RoundRiskFactorDurations)
                        {
                            // Ceiling rounds both values up to whole numbers: 16.25 becomes 17 and
                            // 10 stays 10.
                            bestCaseDuration = Math.Ceiling(bestCaseDuration);
                            worstCaseDuration = Math.Ceiling(worstCaseDuration);
                        }

                        // set the values in table
                        task.TrySetField(ScheduleRiskTool.Settings.BestCaseDurationField, bestCaseDuration.ToString());
                        // The values are written as plain numbers formatted with the current
                        // culture; with no unit, the duration fields apply their own default unit.
                        task.TrySetField(ScheduleRiskTool.Settings.WorstCaseDurationField, worstCaseDuration.ToString());

                    }
                }
            }
            catch (Exception e)
            {
                _brasatecApp.Logger.Log(e.Message);
                _brasatecApp.Logger.Log(e.StackTrace);
                System.Windows.Forms.MessageBox.Show("An error occured while calculating best and worst case durations. " +
                    "Please see the log for details. Logs can be accessed by clicking the \"Open Logs Folder\" button in the BRASATEC Tools Help menu.", 
                    "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            _mspHelper.Optimizer.OptimizeEnd();
            IsBusy = false;

        }

        private bool CanExecuteCalculatedDurationsFromRiskFactors()
        {
            return !IsBusy;
        }
        #endregion
        #endregion

        #region Initialization Methods
        /// <summary>
        /// Fills the iterations input from Settings. A stored count of 0 or less is treated as
        /// unset, and the input shows 5000.
        /// </summary>
        private void SetSRAIterations()
        {
            if (ScheduleRiskTool.Settings.SRAIterations > 0)
            {
                SRAIterations = ScheduleRiskTool.Settings.SRAIterations.ToString();
            }
            else
            {
                SRAIterations = 5000.ToString(); // default
            }
        }

        /// <summary>
        /// Reloads everything for the project in the newly active window, in dependency order.
        /// Custom fields are refreshed and Settings switch to that project, then the lists are
        /// rebuilt, then selections are made from those lists, and then configurations and
        /// iterations load. The handler is detached so that loading selections does not write back
        /// into Settings.
        /// </summary>
        private void BRASATECScheduleRiskToolViewModel_WindowActivate(Microsoft.Office.Interop.MSProject.Window activatedWindow)
        {
            PropertyChanged -= BRASATECScheduleRiskToolViewModel_PropertyChanged;
            _mspHelper.Fields.RefreshCustomFields();
            // Settings must switch to the active project before SetSelectedFields reads its field
            // constants.
            ScheduleRiskTool.Settings.ChangeProject(_mspHelper.Application.ActiveProject);
            PopulateFieldCollections();
            SetSelectedFields();
            PopulateRiskFactorConfigurations();
            SetSRAIterations();
            PropertyChanged += BRASATECScheduleRiskToolViewModel_PropertyChanged;
        }

        /// <summary>
        /// Rebuilds RiskFactorConfigurations from the JSON files in the configurations folder. The
        /// Default configuration always comes first, and the others follow in the order GetFiles
        /// returns them.
        /// </summary>
        private void PopulateRiskFactorConfigurations()
        {
            if (!_riskFactorsConfigsDir.Exists)
            {
                _riskFactorsConfigsDir.Create();
            }

            FileInfo defaultConfig = new FileInfo(Path.Combine(_riskFactorsConfigsDir.FullName, "Default.json"));
            RiskFactorConfiguration defaultRiskFactorConfig = null;
            // An existing Default.json is deleted and written again from
            // RiskFactorConfiguration.Default(), so manual edits to that file do not last past
            // this call.
            if (defaultConfig.Exists)
            {
                try
                {
                    defaultConfig.Delete();
                    defaultRiskFactorConfig = CreateDefaultConfigFile(defaultConfig);
                }
                catch (Exception)
                {
                    // If deleting or rewriting fails, the file still on disk is read instead and
                    // named "Default". If that read also fails, the exception leaves this method.
                    defaultRiskFactorConfig = JsonConvert.DeserializeObject<RiskFactorConfiguration>(File.ReadAllText(defaultConfig.FullName));
                    defaultRiskFactorConfig.Name = "Default";
                }
            }
            else
            {
                defaultRiskFactorConfig = CreateDefaultConfigFile(defaultConfig);
            }

            // Default.json is included in this listing and skipped by the path comparison below.
            var configFiles = _riskFactorsConfigsDir.GetFiles("*.json");

            List<RiskFactorConfiguration> configs = new List<RiskFactorConfiguration>();
            configs.Add(defaultRiskFactorConfig);
            foreach (var configFile in configFiles)
            {
                if (configFile.FullName == defaultConfig.FullName)
                {
                    continue;
                }
                RiskFactorConfiguration config = null;
                try
                {
                    // A file that cannot be read or deserialized, or that yields null, throws
                    // inside this try and is skipped without a message.
                    config = JsonConvert.DeserializeObject<RiskFactorConfiguration>(File.ReadAllText(configFile.FullName));
                    // The display name comes from the file name without .json, not from the file's
                    // contents.
                    config.Name = FileHelper.GetFileNameWithoutExtension(configFile.Name, ".json");
                }
                catch (Exception)
                {
                    continue;
                }
                configs.Add(config);
            }
            // A new collection is assigned instead of editing the old one, so
            // SelectedRiskFactorConfiguration may still refer to an entry from the previous list.
            RiskFactorConfigurations = new ObservableCollection<RiskFactorConfiguration>(configs);
        }

        /// <summary>
        /// Serializes RiskFactorConfiguration.Default() as indented JSON and overwrites the given
        /// file. It returns the same object, with whatever Name Default() gives it.
        /// </summary>
        private static RiskFactorConfiguration CreateDefaultConfigFile(FileInfo defaultConfig)
        {
            var defaultConfigOptions = RiskFactorConfiguration.Default();
            var defaultJson = JsonConvert.SerializeObject(defaultConfigOptions, Formatting.Indented);
            File.WriteAllText(defaultConfig.FullName, defaultJson);
            return defaultConfigOptions;
        }
        #endregion


        #region Sensitivity Analysis
        private DelegateCommand _runSensitivityAnalysisCommand;
        public DelegateCommand RunSensitivityAnalysisCommand =>
            _runSensitivityAnalysisCommand ?? (_runSensitivityAnalysisCommand = new DelegateCommand(ExecuteRunSensitivityAnalysisCommand,
                CanExecuteRunSensitivityAnalysisCommand));

        /// <summary>
        /// Runs the sensitivity analysis with IsBusy set and the handler detached, selects the
        /// first key event and draws its tornado chart. It follows the same cleanup pattern as the
        /// SRA run, and both catch paths fall through to it.
        /// </summary>
        private void ExecuteRunSensitivityAnalysisCommand()
        {
            IsBusy = true;
            PropertyChanged -= BRASATECScheduleRiskToolViewModel_PropertyChanged;
            _mspHelper.Optimizer.OptimizeStart();
            ShowPresensitivityLabel = false;
            try
            {
                SensitivityResults = ScheduleRiskTool.RunSensitivityAnalysis(_mspHelper.Application.ActiveProject);
                // Set while the handler is detached, so the chart is built once by the explicit
                // SetupSensitivtyGraph call below.
                SelectedSensitivityKeyEventResult = SensitivityResults.KeyEventResults[0];
                _mspHelper.Application.ActiveProject.ShowAll();
                SetupSensitivtyGraph();
                SensitivityHasRun = true;
            }
            catch (RiskAnalysisNetworkException e)
            {
                // The pre-sensitivity label comes back only if no sensitivity run has succeeded
                // yet. Otherwise the earlier results stay on screen.
                if (!SensitivityHasRun)
                {
                    ShowPresensitivityLabel = true;
                }
                System.Windows.Forms.MessageBox.Show(e.Message, "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            catch (Exception e)
            {
                if (!SensitivityHasRun)
                {
                    ShowPresensitivityLabel = true;
                }
                _brasatecApp.Logger.Log(e.Message);
                _brasatecApp.Logger.Log(e.StackTrace);
                System.Windows.Forms.MessageBox.Show("An error occured while running the SRA. Please see the log for details. " +
                    "Logs can be accessed by clicking the \"Open Logs Folder\" button in the BRASATEC Tools Help menu.", "BRASATEC Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // Cleanup runs after success and after either caught exception.
            _mspHelper.Optimizer.OptimizeEnd();
            PropertyChanged += BRASATECScheduleRiskToolViewModel_PropertyChanged;
            IsBusy = false;

        }

        private bool CanExecuteRunSensitivityAnalysisCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Builds a tornado chart for SelectedSensitivityKeyEventResult, with one row per sensitive
        /// task. Opportunity days are negated so they extend to the left of zero, and risk days
        /// extend to the right. Labels and axis ticks show absolute values.
        /// </summary>
        private void SetupSensitivtyGraph()
        {
            List<string> taskNames = new List<string>();
            List<double> opportunityDays = new List<double>();
            List<double> riskDays = new List<double>();

            // Point labels drop the sign added by negation: an opportunity of 6.7 is stored as
            // -6.7 and labelled "6.7".
            Func<ChartPoint, string> dataLabelFormatter = point => Math.Abs(point.X).ToString("0.0");
            int xMax = 0;
            if (SelectedSensitivityKeyEventResult != null)
            {
                // Tasks are sorted in ascending order of TotalSensitivity, so task names, risk
                // values and opportunity values keep matching positions in their three lists.
                foreach (var task in SelectedSensitivityKeyEventResult.SensitiveTasks.OrderBy(x => x.TotalSensitivity))
                {
                    taskNames.Add(task.Name);
                    // The axis extent is the ceiling of the largest risk or opportunity value seen
                    // so far. For example, risk 4.2 and opportunity 6.7 give xMax 7.
                    if (task.RiskDays > xMax)
                    {
                        xMax = (int)Math.Ceiling(task.RiskDays);
                    }
                    if (task.OpportunityDays > xMax)
                    {
                        xMax = (int)Math.Ceiling(task.OpportunityDays);
                    }
                    riskDays.Add(task.RiskDays);
                    opportunityDays.Add(task.OpportunityDays);
                }
            }
            else
            {
                // A chart with no selection gets a 0–10 extent. A selection with no sensitive
                // tasks keeps xMax at 0.
                xMax = 10;
            }

            StackedRowSeries oppSeries = new StackedRowSeries()
            {
                Title = "Opportunity",
                Values = new ChartValues<double>(opportunityDays.Select(x => -x)),
                ScalesXAt = 0,
                ScalesYAt = 0,
                StackMode = StackMode.Values,
                LabelPoint = dataLabelFormatter,
                PointGeometry = DefaultGeometries.Square
            };

            StackedRowSeries riskSeries = new StackedRowSeries()
            {
                Title = "Risk",
                Values = new ChartValues<double>(riskDays),
                ScalesXAt = 0,
                ScalesYAt = 0,
                StackMode = StackMode.Values,
                LabelPoint = dataLabelFormatter,
                PointGeometry = DefaultGeometries.Square
            };

            var yAxis = BRASATECAxisDefinition.CreateTornadoChartYAxis(taskNames.ToArray(), string.Empty);
            var xAxis = BRASATECAxisDefinition.CreateTornadoChartXAxis(oppSeries, xMax);
            xAxis.Title = "";
            // "0d" prints the absolute value followed by a literal d, so a tick at -5 reads "5d".
            xAxis.LabelFormatter = value => Math.Abs(value).ToString("0d");

            // The axes are built first and the series attached after, in the same order as the two
            // series defined above.
            SensitivityGraphData = BRASATECChartDataSource.NewFromAxesDefinitions(yAxis, xAxis);
            SensitivityGraphData.Series = new SeriesCollection(oppSeries, riskSeries);
        }

        #region ExportSensitivityResults
        private DelegateCommand _exportKeyEventSensitivityResultToExcelCommand;
        public DelegateCommand ExportKeyEventSensitivityResultToExcelCommand =>
            _exportKeyEventSensitivityResultToExcelCommand ?? (_exportKeyEventSensitivityResultToExcelCommand = new DelegateCommand(ExecuteExportKeyEventSensitivityResultToExcelCommand,
                CanExecuteExportKeyEventSensitivityResultToExcelCommand));

        /// <summary>
        /// Fills a new workbook in a hidden Excel instance through NetOffice automation, then shows
        /// Excel with the workbook left open. No file is saved here. IsBusy and the wait cursor
        /// cover the work, and failures are logged and reported.
        /// </summary>
        private void ExecuteExportKeyEventSensitivityResultToExcelCommand()
        {
            _pk.Message = "Exporting data...";
            _pk.Value = 0;
            IsBusy = true;
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            using (NetOffice.ExcelApi.Application excel = new NetOffice.ExcelApi.Application())
            {
                try
                {
                    Workbook workbook = excel.Workbooks.Add();
                    // Visibility, alerts and screen updating are turned off while worksheets are
                    // added, then turned back on before Excel is shown.
                    excel.Visible = false;
                    excel.DisplayAlerts = false;
                    excel.ScreenUpdating = false;

                    // Current adds a worksheet for the selected key event only; All adds one
                    // worksheet per key event result in list order.
                    if (SensitivityResultsExportOption == ResultsExportOption.Current)
                    {
                        _pk.Max = 1;
                        SelectedSensitivityKeyEventResult.AddResultsAsNewWorksheetInSpreadsheet(workbook);
                        _pk.IncrementProgressValue();
                    }
                    else if (SensitivityResultsExportOption == ResultsExportOption.All)
                    {
                        _pk.Max = SensitivityResults.KeyEventResults.Count;
                        foreach (var keyEventResult in SensitivityResults.KeyEventResults)
                        {
                            keyEventResult.AddResultsAsNewWorksheetInSpreadsheet(workbook);
                            _pk.IncrementProgressValue();
                        }
                    }
                    excel.ScreenUpdating = true;
                    excel.DisplayAlerts = true;
                    excel.Visible = true;
                    // Releases the NetOffice child proxies created during the export. The Excel
                    // window stays open for the user.
                    excel.DisposeChildInstances();
                }
                catch (Exception e)
                {
                    _brasatecApp.Logger.Log(e.Message);
                    _brasatecApp.Logger.Log(e.StackTrace);
                    System.Windows.Forms.MessageBox.Show("An error occured while exporting Sensitivity Analysis results. Please see the log for details. " +
                        "Logs can be accessed by clicking the \"Open Logs Folder\" button in the BRASATEC Tools Help menu.", "BRASATEC Tools",
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            // Reset after the using block, so the cursor returns to normal after both success and
            // failure.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            IsBusy = false;
        }

        private bool CanExecuteExportKeyEventSensitivityResultToExcelCommand()
        {
            return !IsBusy;
        }
        #endregion
        #endregion

        #region Directional Path Tools
        private DelegateCommand _openDirectionalPathToolCommand;
        public DelegateCommand OpenDirectionalPathToolCommand =>
            _openDirectionalPathToolCommand ?? (_openDirectionalPathToolCommand = new DelegateCommand(ExecuteOpenDirectionalPathToolCommand,
                CanExecuteOpenDirectionalPathToolCommand));

        /// <summary>
        /// Publishes OpenDirectionalPathToolEvent with no payload through the event aggregator; any
        /// subscribers respond to it.
        /// </summary>
        private void ExecuteOpenDirectionalPathToolCommand()
        {
            _ea.GetEvent<OpenDirectionalPathToolEvent>().Publish();
        }

        private bool CanExecuteOpenDirectionalPathToolCommand()
        {
            return !IsBusy;
        }
        #endregion
        #region Distribution Mode Mapping
        private DelegateCommand _openDistributionModeMapDialog;
        public DelegateCommand OpenDistributionModeMapDialog =>
            _openDistributionModeMapDialog ?? (_openDistributionModeMapDialog = new DelegateCommand(ExecuteOpenDistributionModeMapDialog,
                CanExecuteOpenDistributionModeMapDialog));

        /// <summary>
        /// Hands the current Settings.TaskDistributionModeMap to the "DistributionModeMap" dialog.
        /// OnDistributionModeMapDialogClosed receives the result.
        /// </summary>
        private void ExecuteOpenDistributionModeMapDialog()
        {
            IDialogParameters parameters = new DialogParameters();
            parameters.Add("DistributionModeMap", ScheduleRiskTool.Settings.TaskDistributionModeMap);
            ViewHelper.ShowDialogWindowCenter("DistributionModeMap", parameters, OnDistributionModeMapDialogClosed, true);
        }

        /// <summary>
        /// Acts only when the dialog returns OK. A null map in the result leaves the existing map
        /// in place, but the confirmation is still shown.
        /// </summary>
        private void OnDistributionModeMapDialogClosed(IDialogResult result)
        {
            if (result != null && result.Result == ButtonResult.OK)
            {
                var newMap =  result.Parameters.GetValue<Dictionary<DistributionModeType, string>>("DistributionModeMap");
                if (newMap != null)
                {
                    ScheduleRiskTool.Settings.TaskDistributionModeMap = newMap;
                }
                System.Windows.Forms.MessageBox.Show("Distribution Mode Map saved!", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private bool CanExecuteOpenDistributionModeMapDialog()
        {
            return !IsBusy;
        }
        #endregion
        /// <summary>
        /// Loads the active project's fields and follows window switches while the tool is open.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            ((_EProjectApp2_Event)_mspHelper.Application).WindowActivate += BRASATECScheduleRiskToolViewModel_WindowActivate;
            // WindowActivate fires only on later switches, so the handler is called once directly
            // to load data for the window that is already active.
            BRASATECScheduleRiskToolViewModel_WindowActivate(_mspHelper.Application.ActiveWindow);
        }

        /// <summary>
        /// Detaches both the Project WindowActivate handler and the PropertyChanged handler, so a
        /// closed dialog no longer reacts to window switches or writes into Settings.
        /// </summary>
        public void OnDialogClosed()
        {
            ((_EProjectApp2_Event)_mspHelper.Application).WindowActivate -= BRASATECScheduleRiskToolViewModel_WindowActivate;
            PropertyChanged -= BRASATECScheduleRiskToolViewModel_PropertyChanged;
        }

        /// <summary>
        /// Closing is never blocked, even while IsBusy is true.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        #endregion
    }
}
