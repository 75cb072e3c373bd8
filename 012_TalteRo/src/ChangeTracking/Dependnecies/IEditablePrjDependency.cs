/*
 * Extends a tracked dependency with a writable link type and lag, with the lag held as a string.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.Tasks;
using TalteRo.DependencyAnalysis;
using CyraVik.Common.TextServices;

namespace TalteRo.ChangeTracking.Dependnecies
{
    public interface IEditablePrjDependency : ITrackedPrjDependency
    {
        PjTaskLinkType CurrentType { get; set; }

        string CurrentLagString { get; set; }

    }
}
