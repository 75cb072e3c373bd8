/*
 * Records one link to a task unique ID that doesn't exist in its project, as one row of an
 * EPPlus-exported table whose column headers and order, one through seven, come from the
 * attributes. It holds the missing task's project and ID, the project and the native and
 * integrated IDs of the task carrying the link, and how it was linked.
 */
using OfficeOpenXml.Attributes;
using System.Threading.Tasks;

namespace MSProjectUtilities.MultiProject
{
    public class InvalidExternalTaskReference : I_InvalidExternalTaskReference
    {
        [EpplusTableColumn(Header = "Project of Task That Doesnt Exist", Order = 1)]
        public string Project { get; set; }
        [EpplusTableColumn(Header = "Unique ID of Task That Doesnt Exist", Order = 2)]
        public int NonExistantUniqueID { get; set; }
        [EpplusTableColumn(Header = "Project of Task Being Linked Into", Order = 3)]
        public string ProjectOfTaskLinkedInto { get; set; }
        [EpplusTableColumn(Header = "Native Unique ID of Task Being Linked Into", Order = 4)]
        public int BaseUniqueIdOfTaskLinkedInto { get; set; }
        [EpplusTableColumn(Header = "Integrated Unique ID of Task Being Linked Into", Order = 5)]
        public int IntegratedUniqueIdOfTaskLinkedInto { get; set; }
        /// <summary>
        /// The two flags are independent booleans, so a row may mark either, both or neither.
        /// </summary>
        [EpplusTableColumn(Header = "Linked as Predecessor?", Order = 6)]
        public bool LinkedAsPredecessor { get; set; }
        [EpplusTableColumn(Header = "Linked as Successor?", Order = 7)]
        public bool LinkedAsSuccessor { get; set; }

    }
}
