/*
 * Holds the dependency tracer view model's state: the selected task with its predecessor and
 * successor lists and counts, commands to show, filter, add to the view, remove, export and change
 * duration, five extra display fields each for the dependency tables and the selected task table,
 * the tracer settings, progress and busy flags.
 */
using Prism.Commands;
using Prism.Events;
using TalteRo.DependencyAnalysis;
using MibeTra.Models;
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using CyraVik.WPF.Extended;
using System.Collections.ObjectModel;
using System.Windows.Input;

namespace MibeTra.ViewModels
{
    public partial class DependencyTracerViewModel
    {
        private DelegateCommand _acceptChangesCommand;
        /// <summary>
        /// Holds SelectedDependencyTracerTask items in an observable collection, while
        /// _selectedTask holds a single one.
        /// </summary>
        private ObservableCollection<SelectedDependencyTracerTask> _activelySelectedTask;
        /// <summary>
        /// Predecessor and successor dependencies sit in separate collections; _selectedPredecessor
        /// and _selectedSuccessor each hold one MSPTaskDependency.
        /// </summary>
        private ObservableCollection<MSPTaskDependency> _activelySelectedTaskPredecessors;
        private ObservableCollection<MSPTaskDependency> _activelySelectedTaskSuccessors;
        private DelegateCommand _addAllDependenciesToCurrentViewCommand;
        private DelegateCommand _addPredecessorsToViewCommand;
        private DelegateCommand _addSuccessorsToCurrentViewCommand;
        private DelegateCommand _adjustSettingsCommand;
        private IAldeTix _brasatecApp;
        private bool _canDecreaseDuration;
        private bool _canFilterForAllDependencies;
        private bool _canFilterForPredecessors;
        private bool _canFilterForSuccessors;
        private bool _canIncreaseDuration;
        private DelegateCommand _cancelChangesCommand;
        private string _dateFormat;
        private DelegateCommand _decreaseDurationCommand;
        private DelegateCommand _deletePredecessorCommand;
        private DelegateCommand _deleteSuccessorCommand;
        /// <summary>
        /// Five fixed DisplayableMSPField slots for the dependency tables; the selected task table
        /// has its own five.
        /// </summary>
        private DisplayableMSPField _dependencyTablesAdditionalField1;
        private DisplayableMSPField _dependencyTablesAdditionalField2;
        private DisplayableMSPField _dependencyTablesAdditionalField3;
        private DisplayableMSPField _dependencyTablesAdditionalField4;
        private DisplayableMSPField _dependencyTablesAdditionalField5;
        /// <summary>
        /// The parameter is the WPF MouseEventArgs of the triggering event.
        /// </summary>
        private DelegateCommand<MouseEventArgs> _doubleClickGoToCommand;
        private IDependencyTracerSettings _dtSettings;
        private IEventAggregator _eventAggregator;
        /// <summary>
        /// The guard read and set by HookupEvents and UnhookEvents; it is this private field, not
        /// an EventsHookedUp property.
        /// </summary>
        private bool _eventsHookedUp;
        private DelegateCommand _exportAllToExcelCommand;
        private DelegateCommand _exportPredecessorsToExcelCommand;
        private DelegateCommand _exportSuccessorsToExcelCommand;
        /// <summary>
        /// Takes an object parameter; focusCommand at the end is a different field, of type
        /// SSIButton.
        /// </summary>
        private DelegateCommand<object> _focusCommand;
        private DelegateCommand _increaseDurationCommand;
        private bool _isLoadingDependencies;
        private IProgressKeeper _pk;
        private int _predecessorsCount;
        private DelegateCommand _removeCheckedPredecessorsCommand;
        private DelegateCommand _removeCheckedSuccessorsCommand;
        private MSPTaskDependency _selectedPredecessor;
        private MSPTaskDependency _selectedSuccessor;
        private SelectedDependencyTracerTask _selectedTask;
        private DisplayableMSPField _selectedTaskTableAdditionalField1;
        private DisplayableMSPField _selectedTaskTableAdditionalField2;
        private DisplayableMSPField _selectedTaskTableAdditionalField3;
        private DisplayableMSPField _selectedTaskTableAdditionalField4;
        private DisplayableMSPField _selectedTaskTableAdditionalField5;
        private DelegateCommand _showAllDependenciesCommand;
        private DelegateCommand _showPredecessorsCommand;
        private DelegateCommand _showSuccessorsCommand;
        private int _successorsCount;
        private SSIButton focusCommand;
    }
}
