/*
 * Gives the fourteen-point auditor a readonly IMSPIntegratedProjectHelper, which can be assigned
 * only in a constructor.
 */
using MSProjectUtilities.MultiProject;
namespace TalteRo.ScheduleHealth.DCMA
{
    public partial class FourteenPointAuditor
    {
        private readonly IMSPIntegratedProjectHelper multiProjectHelper;
    }
}
