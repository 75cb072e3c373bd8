namespace TalteRo.ChangeTracking.Assignments
{
    /// <summary>An added or changed assignment carrying its field edits.</summary>
    public interface IEditablePrjAssignment : ITrackedPrjAssignment, ICanHaveChangedFieldValues<IEditablePrjAssignment>
    {
    }
}
