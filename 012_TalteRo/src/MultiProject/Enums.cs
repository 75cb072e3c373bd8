/*
 * Names the six settings for posting dates between multi-project schedules, once as project-level
 * property names and once as registry value names; both enums list the three posting directions in
 * the same order.
 */
namespace TalteRo.MultiProject
{
    public enum SyncPostProjectLevelPropertyName
    {
        BRASATECMultiProjectSync_PostDateGiverToGiver,
        BRASATECMultiProjectSync_PostGiverToGiverDateField,
        BRASATECMultiProjectSync_PostDateGiverToReceiver,
        BRASATECMultiProjectSync_PostGiverToReceiverDateField,
        BRASATECMultiProjectSync_PostDateReceiverToReceiver,
        BRASATECMultiProjectSync_PostReceiverToReceiverDateField
    }

    public enum SyncPostOldRegistryPropertyName
    {
        ckPostOutputDatesFromActiveProjectToOutputs,
        cboPostOutputToOutput,
        ckPostOutputDatesFromActiveProjectToInputs,
        cboPostOutputsToInputs,
        ckPostInputDatesFromActiveProjectToInputs,
        cboPostInputToInput
    }
}
