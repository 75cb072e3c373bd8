/*
 * Declares four MSPTaskTypeDefinition fields shared by the auditor settings, one for each task
 * kind: loe, svt, planning package and schedule margin.
 */
using MSProjectUtilities.Tasks;

namespace TalteRo.ScheduleHealth.DCMA
{
    public abstract partial class DCMAAuditorSettingsBase
    {
        private MSPTaskTypeDefinition loeTaskDefinition;
        private MSPTaskTypeDefinition svtTaskDefinition;
        private MSPTaskTypeDefinition planningPackageTaskDefinition;
        private MSPTaskTypeDefinition scheduleMarginTaskDefinition;
    }
}
