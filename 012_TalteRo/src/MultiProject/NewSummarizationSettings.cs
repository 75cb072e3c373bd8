/*
 * Summarization setting names: a code field, then a switch and a post target each for custom,
 * actual and baseline dates, with custom dates also having a get source. There are eight members,
 * as in OldSummarizationSettings.
 */
namespace TalteRo.MultiProject
{
    public enum NewSummarizationSettings
    {
        BRASATECMultiProjectSync_SummarizationCodeField,
        BRASATECMultiProjectSync_SummarizeCustomDates,
        BRASATECMultiProjectSync_GetSummaryCustomDatesFrom,
        BRASATECMultiProjectSync_PostSummaryCustomDatesTo,
        BRASATECMultiProjectSync_SummarizeActualDates,
        BRASATECMultiProjectSync_PostSummaryActualDatesTo,
        BRASATECMultiProjectSync_SummarizeBaselineDates,
        BRASATECMultiProjectSync_PostSummaryBaselineDatesTo,
    }
}
