/*
 * Links handoffs in a given project using LinkOptions; InitializeSettings also takes a project.
 */
using TalteRo.MultiProject;

namespace TalteRo.MultiProject
{
    public interface IMasterProjectLinker : IMultiProjectToolBase
    {
        MasterProjectLinkerSettings LinkOptions { get; set; }

        void InitializeSettings(Microsoft.Office.Interop.MSProject.Project prj);

        MasterProjectLinkResult LinkHandoffs(Microsoft.Office.Interop.MSProject.Project prj);
    }
}
