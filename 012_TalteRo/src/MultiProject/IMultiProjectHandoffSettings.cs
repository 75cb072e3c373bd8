/*
 * Names the fields holding the handoff code and the giver and receiver flags, plus the words used
 * for each side, loaded and saved per project.
 */
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.MultiProject
{
    public interface IMultiProjectHandoffSettings
    {
        PjField GiverFlagField { get; set; }
        GiverAlias GiverName { get; set; }
        PjField HandoffCodeField { get; set; }
        PjField ReceiverFlagField { get; set; }
        ReceiverAlias ReceiverName { get; set; }


        void InitializeProperties(Microsoft.Office.Interop.MSProject.Project prj);

        void SaveProperties(Microsoft.Office.Interop.MSProject.Project prj);
    }
}
