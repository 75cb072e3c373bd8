/*
 * Holds the change importer, the event aggregator and the region manager.
 */
using Prism.Events;
using Prism.Regions;
using TalteRo.ChangeTracking;

namespace MibeTra.ViewModels
{
    public partial class BRASATECChangeImporterViewModel
    {
        private ISSIChangeImporter _changeImporter;
        private IEventAggregator _ea;
        private IRegionManager _rm;
    }
}
