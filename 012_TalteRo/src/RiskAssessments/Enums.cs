/*
 * Choice lists for risk assessments: the assessment kind, how an SRA network task is modelled,
 * which distribution shape is used, any lean toward best or worst case, and how risks or
 * opportunities occur.
 */
namespace TalteRo.RiskAssessments
{
    public enum RiskAssessmentType
    {
        SRA, Sensitivity, CRA
    }

    public enum SRANetworkTaskType
    {
        DurationUncertainty, RiskOrOpportunity, Combination
    }

    public enum DistributionModeType
    {
        Triangular, BetaPERT, Normal, Uniform
    }

    public enum DurationUncertaintyLean
    {
        NoLean, BestCase, WorstCase
    }

    public enum CommonRiskOrOpportunityBehavior
    {
        MutuallyExclusive, SimultaneousOccurance
    }

    public enum RiskOrOpportunityOccuranceMode
    {
        RandomEachIteration,
        ExactPercentageOverall
    }
}
