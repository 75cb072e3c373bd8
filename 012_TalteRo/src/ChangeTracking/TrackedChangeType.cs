/*
 * Says whether an item was changed, added or deleted; Changed is 0.
 */
namespace TalteRo.ChangeTracking
{
    public enum TrackedChangeType
    {
        Changed,
        Added,
        Deleted,
    }
}
