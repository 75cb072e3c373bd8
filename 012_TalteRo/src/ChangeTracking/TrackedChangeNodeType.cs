/*
 * Names the kind of item a tracked change is attached to.
 */
using System.Threading.Tasks;

namespace TalteRo.ChangeTracking
{
    public enum TrackedChangeNodeType
    {
        Task,
        FieldValue,
        Dependency,
        Assignment,
        Snapshot,
    }
}
