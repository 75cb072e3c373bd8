/*
 * A record with a native ID that also reports its entity kind.
 */
namespace TalteRo.ChangeTracking
{
    public interface ITrackedPrjDataSheetRecord : IHasNativeUID
    {
        DataSheetRecordEntity EntityType { get; }
    }
}
