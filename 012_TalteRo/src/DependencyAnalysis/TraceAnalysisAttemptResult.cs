/*
 * Outcome of a trace attempt; Success is 0, so it is the default value.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum TraceAnalysisAttemptResult
    {
        Success,
        NullTasksSelectedError,
        TraceLogNullError,
        FieldsNotWritableError,
        TooManyTasksSelectedError,
        OtherError
    }
}
