/*
 * Enumerates the add-in's tools by name, with UnKnown as the last of 29 members.
 */
namespace TalteRo
{
    public enum BRASATEC_VSTO_Tool
    {
        /// <summary>
        /// Values are implicit and start here at 0, so an unset variable of this type reads
        /// TraceTools rather than UnKnown, and inserting a member renumbers every later one.
        /// </summary>
        TraceTools,
        DependencyTracer,
        Toolbox,
        ScheduleSanitizer,
        FourteenPointAssessment,
        AdjustEndDate,
        Watchlist,
        SubprojectSyncer,
        MasterProjectLinker,
        HandoffIdentifier,
        MultiProjectCommonSettings,
        MultiProjectIntegrate,
        MultiProjectDistribute,
        ChangeRecorder,
        ChangeRecoderSettings,
        ChangeImporter,
        SPDGenerator,
        EnterpriseFieldsPopulator,
        DirectionalPathTool,
        ConnectingPathTool,
        ExternalDependencyIdentifier,
        ExternalDependencyConverter,
        CasperAI,
        Subtasks,
        AddinSettings,
        AddCommonDependency,
        ScheduleRiskAnalysis,
        SaveEnterpriseProjectsLocally,
        UnKnown,
    }
}
