/*
 * Older handoff setting names; five members against three in the new set.
 */
namespace TalteRo.MultiProject
{
    public enum OldHanoffSettingsName
    {
        SpIoTextField,

        InputFlag,

        OutputFlag,

        IONameInput,

        IONameOutput,
    }
}
