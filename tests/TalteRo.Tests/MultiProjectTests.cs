/*
 * Tests handoffs between two open copies of the sample, and subproject synchronisation. A task
 * with a handoff code and the giver flag in one project is listed as a giver there. The task with
 * the same code and the receiver flag in the other project is listed as a receiver.
 */
using System.IO;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using TalteRo.MultiProject;
using Xunit;

namespace TalteRo.Tests
{
    public class MultiProjectTests : AddIn
    {
        [Fact]
        public void Handoffs_AreIdentifiedAsGiverInOneProjectAndReceiverInTheOther()
        {
            var receiving = Open();
            var settings = Resolve<IMultiProjectHandoffSettings>();
            // InitializeProperties runs before the handoff code, giver and receiver field
            // properties are read below.
            settings.InitializeProperties(Prj);
            T("Backend").SetField(settings.HandoffCodeField, "H1");
            T("Backend").SetField(settings.GiverFlagField, "Yes");
            T("Integration", receiving).SetField(settings.HandoffCodeField, "H1");
            T("Integration", receiving).SetField(settings.ReceiverFlagField, "Yes");
            var general = Resolve<IMultiProjectHandoffGeneral>();

            var givers = general.GetGivers(Prj);
            var receivers = general.GetReceivers(receiving);

            Assert.Equal("H1 Backend", string.Join(",", givers.Select(h => h.HandoffCode + " " + h.Task.Name)));
            Assert.Equal("H1 Integration", string.Join(",", receivers.Select(h => h.HandoffCode + " " + h.Task.Name)));
            // Prj has only a giver flag set, so it yields no receivers.
            Assert.Empty(general.GetReceivers(Prj));
        }

        [Fact]
        public void OneToOneData_FromASubprojectFileThatIsGone_IsSkipped()
        {
            var sync = Resolve<ISubprojectSynchronizer>();
            sync.InitializeProperties(Prj);

            // The path points to a file that is not there, so that subproject is skipped rather
            // than stopping the run.
            var result = sync.GetOneToOneDataFromSubprojects(Prj, new[] { Path.Combine(Path.GetTempPath(), "moved-subproject.xml") });

            Assert.Empty(result.TasksSynchronized);
        }
    }
}
