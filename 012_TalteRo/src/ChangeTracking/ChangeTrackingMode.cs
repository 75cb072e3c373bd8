/*
 * Selects whether change tracking is recording edits or importing them.
 */
namespace TalteRo.ChangeTracking
{
    public enum ChangeTrackingMode
    {
        Record,
        Import
    }
}
