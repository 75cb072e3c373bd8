/*
 * Holds the private state of DirectionalPathAnalysisViewModel: observable collections and a
 * selection for binding, a DirectionalPathController reference, and a command with its running
 * flag.
 */
using Prism.Commands;
using TalteRo.DependencyAnalysis.DirectionalPath;
using MibeTra.Models;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels.DirectionalPath
{
    public partial class DirectionalPathAnalysisViewModel
    {
        /// <summary>
        /// Each integer key maps to its own observable collection of task models.
        /// </summary>
        private Dictionary<int, ObservableCollection<DirectionalPathTaskModel>> _directionalPathTaskModelsDictionary;
        private ObservableCollection<MultiDirectionalPath> _directionalPaths;
        private DirectionalPathController _dpController;
        private bool _isRunningDragAnalysis;
        private DelegateCommand _runDragAnalysisCommand;
        private MultiDirectionalPath _selectedDirectionalPath;
    }
}
