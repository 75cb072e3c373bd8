/*
 * Exposes a change's native integer unique ID, read-only here.
 */
namespace TalteRo.ChangeTracking
{
    public interface IHasNativeUID : ITrackedChange
    {
        int NativeUniqueID { get; }
    }
}
