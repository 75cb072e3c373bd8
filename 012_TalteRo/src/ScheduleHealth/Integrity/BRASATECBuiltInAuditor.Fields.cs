/*
 * Gives the built-in auditor a readonly IMSPIntegratedProjectHelper, which can be assigned only in
 * a constructor.
 */
using MSProjectUtilities.MultiProject;
namespace TalteRo.ScheduleHealth.Integrity
{
    public partial class BRASATECBuiltInAuditor
    {
        private readonly IMSPIntegratedProjectHelper multiProjectHelper;
    }
}
