/*
 * Every tracked change reports what happened and to which node kind.
 */
namespace TalteRo.ChangeTracking
{
    public interface ITrackedChange
    {
        TrackedChangeType ChangeType { get; }
        TrackedChangeNodeType NodeType { get; }
    }
}
