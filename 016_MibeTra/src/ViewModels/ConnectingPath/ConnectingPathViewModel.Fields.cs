/*
 * Holds the controller, the two connecting task models, the set-task command, three button
 * animation flags and whether the path can run or the project is a linked master.
 */
using Prism.Commands;
using TalteRo.DependencyAnalysis.ConnectingPath;
using MibeTra.Models;

namespace MibeTra.ViewModels.ConnectingPath
{
    public partial class ConnectingPathViewModel
    {
        private bool _activeProjectIsLinkedMasterProject;
        private bool _animateButton1;
        private bool _animateButton2;
        private bool _animateButton3;
        private bool _canConnectingPathBeRan;
        private ConnectingPathController _cpc;
        private DelegateCommand<string> _setTaskCommand;
        private ConnectingTaskModel _task1Info;
        private ConnectingTaskModel _task2Info;
    }
}
