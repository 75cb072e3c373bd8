/*
 * Tests two toolbox commands: text edits that touch only the selected Name cells, and removal of a
 * link that a longer chain already implies.
 */
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using TalteRo.Toolbox;
using Xunit;

namespace TalteRo.Tests
{
    public class ToolboxTests : AddIn
    {
        [Fact]
        public void TrimProperCaseAndPrefix_ChangeOnlyTheSelectedCells()
        {
            T("Backend").Name = "  backend work ";
            T("Frontend").Name = " frontend";
            App.SelectTaskField(7, "Name", false, null, 2);
            var toolbox = Resolve<ISSIToolbox>();

            // Trimming runs first, so the prefix is not placed before stray spaces and proper case
            // sees clean words: "  backend work " ends as "B1 Backend Work".
            toolbox.TrimText();
            toolbox.MakeTextProperCase();
            toolbox.AddCommonPrefix("B1 ");

            Assert.Equal("B1 Backend Work", Prj.Tasks[7].Name);
            Assert.Equal("B1 Frontend", Prj.Tasks[8].Name);
            Assert.Equal("Integration", Prj.Tasks[9].Name);
        }

        [Fact]
        public void RemoveRedundantLogic_DropsTheShortcutOfAChain()
        {
            T("Design Review").LinkPredecessors(T("Requirements"));
            var removed = Resolve<ISSIToolbox>().RemoveRedundantLogic(Prj, Prj.Tasks.Cast<Task>().Where(t => t != null).ToArray());

            Assert.Single(removed);
            // The part before any F is the predecessor ID, so only the link to task 4 stays and
            // the direct link to Requirements is gone.
            Assert.Equal("4", T("Design Review").Predecessors.Split('F')[0]);
            Assert.Equal("3", T("Architecture").Predecessors);
        }
    }
}
