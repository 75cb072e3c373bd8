/*
 * Marks an acceptable change that may depend on the added items listed in Contingencies.
 */
using System.Collections.Generic;

namespace TalteRo.ChangeTracking
{
    public interface IPossibilyContingentOnAddedItems : IAcceptableTrackedChange
    {
        List<IAcceptableAddedItem> Contingencies { get; }

        bool IsContingentOnAddedItems { get; }

    }
}
