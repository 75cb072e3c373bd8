/*
 * Older summarization setting names, eight in all, matching the member count of
 * NewSummarizationSettings.
 */
namespace TalteRo.MultiProject
{
    public enum OldSummarizationSettings
    {
        cboHammockID,
        ckHammockOption,
        cboHammockDatesInSP,
        cboHammockDatesInActiveProject,
        ckHammockOptionActualDates,
        cboActualDatesInSP,
        ckHammockOptionBaselineDates,
        cboBaselineDatesInSP,
    }
}
