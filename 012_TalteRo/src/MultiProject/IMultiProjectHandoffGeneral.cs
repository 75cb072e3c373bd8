/*
 * Collects handoffs from a project: all of them, givers only, or receivers only, each with
 * optional progress tracking that is off by default.
 */
using System.Collections.Generic;

namespace TalteRo.MultiProject
{
    public interface IMultiProjectHandoffGeneral
    {
        IMultiProjectHandoffSettings BaseOptions { get; set; }

        List<Handoff> GetAllHandoffs(Microsoft.Office.Interop.MSProject.Project prj, bool trackProgress = false);

        List<Handoff> GetGivers(Microsoft.Office.Interop.MSProject.Project prj, bool trackProgress = false);

        List<Handoff> GetReceivers(Microsoft.Office.Interop.MSProject.Project prj, bool trackProgress = false);
    }
}
