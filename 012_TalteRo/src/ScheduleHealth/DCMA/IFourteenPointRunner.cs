/*
 * Runs the fourteen-point audit over one project using the settable IFourteenPointSettings and
 * returns a FourteenPointResult.
 */
using Microsoft.Office.Interop.MSProject;
using MSProj = Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using TalteRo.ScheduleHealth.DCMA;
using System.Windows;
using CyraVik.Common.Extensions;
using CyraVik.Common.Events;

namespace TalteRo.ScheduleHealth.DCMA
{
    public interface IFourteenPointRunner
    {
        IFourteenPointSettings Settings { get; set; }

        FourteenPointResult Run(MSProj.Project prj);
    }
}
