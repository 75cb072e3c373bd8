namespace FentaLin
{
    #region TimelineIncrementType

    /// <summary>
    /// Same name as FentaLin.Timeline.TimelineIncrementType; code inside FentaLin.Timeline resolves
    /// the unqualified name to that nested enum, not this one.
    /// </summary>
    public enum TimelineIncrementType
    {
        Year,
        Quarter,
        Month,
        Day,
        Hour,
    }

    #endregion TimelineIncrementType
}
