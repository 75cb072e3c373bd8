/*
 * Runs two toolbox jobs on Renumbered.xml, where Unique IDs and IDs differ. It checks that Go To
 * Unique ID matches Unique IDs, and that removing redundant logic drops a direct link that a
 * longer chain already covers. Each job goes through BehindTheCheck, and Answering collects the
 * text it shows.
 */
using System.Windows.Forms;
using TalteRo.Toolbox;
using Xunit;

namespace ElvaZa.Tests
{
    /// <summary>Toolbox jobs on a schedule whose Unique IDs are not its IDs (tests/data/Renumbered.xml: UID = ID + 3).</summary>
    public partial class ElvaZaTests
    {
        [Fact]
        public void GotoUniqueIDFindsTheTaskByItsUniqueIDAndReportsANumberThatIsOnlyAnID()
        {
            OpenInstead("Renumbered.xml");
            Select("Project Start");
            // Unique ID 14 is the task with ID 11. Tasks[1] is the first selected task, because MS
            // Project collections start at 1.
            Assert.Equal("", Answering(() => Typing("14", () => BehindTheCheck("RunToolboxFunction", ToolboxFunction.GotoUniqueID)), DialogResult.OK));
            Assert.Equal("System Test", App.ActiveSelection.Tasks[1].Name);

            // 2 is a valid ID, but no task has Unique ID 2, so the job must report it as missing.
            Assert.Contains("does not exist", Answering(() => Typing("2", () => BehindTheCheck("RunToolboxFunction", ToolboxFunction.GotoUniqueID)), DialogResult.OK));
        }

        [Fact]
        public void RemoveRedundantLogicFromTheWholeProjectRemovesTheShortcutOfAChain()
        {
            OpenInstead("Renumbered.xml");
            T("Release").LinkPredecessors(T("Integration"));
            var shown = Answering(() => BehindTheCheck("RunToolboxFunction", ToolboxFunction.RemoveRedundantLogicFromEntireProject), DialogResult.Yes, DialogResult.No);
            Assert.Contains("has been removed", shown);
            // The Predecessors text lists IDs, and 11 is System Test's ID, so Release keeps only
            // that link.
            Assert.Equal("11", T("Release").Predecessors);
            Assert.Equal("9", T("System Test").Predecessors);
        }
    }
}
