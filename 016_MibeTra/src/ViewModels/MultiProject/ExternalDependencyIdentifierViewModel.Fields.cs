/*
 * Holds the private state of ExternalDependencyIdentifierViewModel. The dependency rows are kept
 * twice: in a plain List and in an observable collection for display. The rest is the commands, a
 * count, flags, the search text with its cancellation source, a progress keeper and the current
 * selection.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Commands;
using MibeTra.Models;
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Input;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class ExternalDependencyIdentifierViewModel
    {
        /// <summary>
        /// A plain List raises no change notifications. Only the observable collection below
        /// notifies bound controls.
        /// </summary>
        private List<ExternalDependencyDataGridModel> _allExternalDependencies;
        private IAldeTix _brasatecApp;
        private DelegateCommand _deleteExternalDependencyCommand;
        private DelegateCommand _deleteMultipleExternalDependenciesCommand;
        private ExternalDependencyDeletionMode _deletionMode;
        private ObservableCollection<ExternalDependencyDataGridModel> _displayedExternalDependencies;
        /// <summary>
        /// This command takes the MouseEventArgs of the triggering mouse event as its parameter.
        /// </summary>
        private DelegateCommand<MouseEventArgs> _doubleClickFilterCommand;
        private DelegateCommand _exportExternalDependenciesToExcelCommand;
        private int _externalDependencyCount;
        private DelegateCommand _getExternalDependenciesCommand;
        private bool _isProcessing;
        private bool _listHasExternalDependencies;
        private string _masterProjectName;
        private IProgressKeeper _pk;
        /// <summary>
        /// A CancellationTokenSource lets a running search be cancelled through its token.
        /// </summary>
        private System.Threading.CancellationTokenSource _searchCancellationTokenSource;
        private string _searchText;
        /// <summary>
        /// Holds one selected row of the grid model type.
        /// </summary>
        private ExternalDependencyDataGridModel _selectedExternalDependency;
    }
}
