/*
 * Get-side sync setting names in five pairs, each option name followed by a matching date field
 * name. The pairs cover giver to receiver, giver to giver, receiver to receiver, and any matching
 * finish or start.
 */
namespace TalteRo.MultiProject
{
    public enum SyncGetProjectLevelPropertyName
    {         
        BRASATECMultiProjectSync_GetDateGiverToReceiver, 
        BRASATECMultiProjectSync_GetGiverToReceiverDateField, 

        BRASATECMultiProjectSync_GetDateGiverToGiver, 
        BRASATECMultiProjectSync_GetGiverToGiverDateField, 

        BRASATECMultiProjectSync_GetDateReceiverToReceiver,
        BRASATECMultiProjectSync_GetReceiverToRecieverDateField,

        BRASATECMultiProjectSync_GetFinishAnyMatchingGR,
        BRASATECMultiProjectSync_GetFinishAnyMatchingGRDateField,

        BRASATECMultiProjectSync_GetStartAnyMatchingGR,
        BRASATECMultiProjectSync_GetStartAnyMatchingGRDateField,
    }
}
