namespace TalteRo.ChangeTracking
{
    /// <summary>A task or resource record at the top of the tracked tree.</summary>
    public interface ITrackedPrjTopLevelItem : IHasTrackingUID, ITrackedPrjDataSheetRecord
    {
    }

    /// <summary>An added task or assignment that other changes can be contingent on.</summary>
    public interface IAcceptableAddedItem : IAcceptableTrackedChange
    {
    }

    /// <summary>An acceptable change held by a parent record.</summary>
    public interface IAcceptableChildTrackedChange<T> : IChildTrackedChange<T>, IPossibilyContingentOnAddedItems
        where T : ITrackedPrjDataSheetRecord
    {
    }
}
