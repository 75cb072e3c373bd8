/*
 * Older link setting names; ckPassPct also appears in SyncCommonHandoffOldPropertyName.
 */
namespace TalteRo.MultiProject
{
    public enum OldLinkSettingName
    {
        ckPassPct, LinkNotes
    }
}
