/*
 * Older names for the get-side sync settings, five members in all.
 */
namespace TalteRo.MultiProject
{
    public enum SyncGetOldRegistryPropertyName
    {                                        
        cboGetOutputsToInputs, ckGetFinishDatesFromRemoteProjects, cboGetFinishDates, ckGetStartDatesFromRemoteProjects, cboGetStartDates
    }
}
