/*
 * Older names, with three members like SyncCommonHandoffNewPropertyName.
 */
namespace TalteRo.MultiProject
{
    public enum SyncCommonHandoffOldPropertyName
    {
        ckPassPct, ckLogSync, cboSyncLog
    }
}
