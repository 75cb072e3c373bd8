/*
 * Contract for integrating subproject files given by path, with options taken from a settable
 * IntegrateSettings object; one method returns an IntegrationResult, the second variant only a
 * bool.
 */
using Microsoft.Office.Interop.MSProject;
using TalteRo.MultiProject.Models;
using TalteRo.MultiProject.Settings;
using System.Collections.Generic;
using MSProj = Microsoft.Office.Interop.MSProject;

namespace TalteRo.MultiProject.Tools
{
    public interface ISubprojectIntegrator
    {
        IntegrateSubprojectsSettings IntegrateSettings { get; set; }

        IntegrationResult IntegrateSubprojects(IEnumerable<string> subprojectPaths);

        bool IntegrateSubprojects2(IEnumerable<string> subprojectPaths);
    }
}
