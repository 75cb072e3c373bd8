/*
 * One-to-one sync setting names: a code field, then switches for durations, actual starts, actual
 * finishes, physical percent complete and constraints.
 */
namespace TalteRo.MultiProject
{
    public enum OneToOneSettingNames
    {
        BRASATECMultiProjectSync_OneToOneCodeField,
        BRASATECMultiProjectSync_OneToOneSyncDurations,
        BRASATECMultiProjectSync_OneToOneSyncActualStarts,
        BRASATECMultiProjectSync_OneToOneSyncActualFinishes,
        BRASATECMultiProjectSync_OneToOneSyncPhysicalPctCompletes,
        BRASATECMultiProjectSync_OneToOneSyncConstraints,
    }
}
