using MSProjectUtilities.MultiProject;
namespace TalteRo.RiskAssessments
{
    public partial class BRASATECScheduleRiskTool
    {
        private readonly IMSPIntegratedProjectHelper _mph;
    }
}
