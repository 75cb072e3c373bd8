/*
 * Current names for sync settings shared by handoffs: receiver completion and sync logging.
 */
namespace TalteRo.MultiProject
{
    public enum SyncCommonHandoffNewPropertyName
    {

        BRASATECMultiProjectSync_MarkReceiversComplete,

         BRASATECMultiProjectSync_LogSyncTransactions,
        
         BRASATECMultiProjectSync_SyncLogField,
    }
}
