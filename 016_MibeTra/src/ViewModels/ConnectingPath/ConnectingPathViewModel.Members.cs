using MSProjectUtilities;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common.Logging;
using TalteRo.DependencyAnalysis.ConnectingPath;
using MibeTra.Models;

namespace MibeTra.ViewModels.ConnectingPath
{
    public partial class ConnectingPathViewModel
    {
        /// <summary>
        /// Shares the controller's settings with the base class; "ConnectingPath" is the region removed when the dialog closes.
        /// </summary>
        public ConnectingPathViewModel(IMSPHelper mspHelper, ConnectingPathController cpc, IEventAggregator eventAggregator,
            IRegionManager regionManager, ISSILogger logger)
            : base(mspHelper, eventAggregator, regionManager, cpc.Settings, "ConnectingPath", logger)
        {
            Title = "BRASATEC Connecting Path Tool";
            _cpc = cpc;
            _task1Info = new ConnectingTaskModel();
            _task2Info = new ConnectingTaskModel();
        }
    }
}
