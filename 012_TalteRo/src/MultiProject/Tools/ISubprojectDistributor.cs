/*
 * Contract for a tool that distributes the subprojects of an open master project into a target
 * directory, steered by a settable DistributeSubprojectSettings object.
 */
using Microsoft.Office.Interop.MSProject;
using TalteRo.MultiProject.Settings;
using System.IO;
using MSProj = Microsoft.Office.Interop.MSProject;

namespace TalteRo.MultiProject.Tools
{
    public interface ISubprojectDistributor
    {
        DistributeSubprojectSettings DistributeSettings { get; set; }

        void DistributeSubprojects(MSProj.Project masterProject, DirectoryInfo outputDirectory);
    }
}
