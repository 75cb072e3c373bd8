/*
 * A tracked dependency owned by an IEditablePrjTask, identified by tracking ID and reporting which
 * direction it runs.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Mvvm;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Tasks;

namespace TalteRo.ChangeTracking
{
    public interface ITrackedPrjDependency : IAcceptableChildTrackedChange<IEditablePrjTask>, IHasTrackingUID
    {
        MSPDependencyDirection Direction { get; }

    }
}
