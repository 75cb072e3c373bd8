/*
 * One exported row per handoff, recording its task's unique ID and whether a matching connection
 * was found.
 */
using OfficeOpenXml.Attributes;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class SyncHandoffLog : HandoffBase, CyraVik.Common.EPPlusExcelUtilities.IExcelExportable
    {

        [EpplusTableColumn(Header ="Handoff UID", Order =2)]
        public int HandoffUID { get; set; }
        

        [EpplusTableColumn(Header = "Connection Made", Order = 5 )]
        public bool ConnectionFound { get; set; }

        public static SyncHandoffLog FromCrossProjectDependency(Handoff cpd)
        {
            // Copies the code, Giver and Receiver from the handoff and takes HandoffUID from its
            // task's UniqueID; ConnectionFound always starts as false.
            return new SyncHandoffLog() { HandoffCode = cpd.HandoffCode, HandoffUID = cpd.Task.UniqueID, Giver=cpd.Giver, Receiver=cpd.Receiver,ConnectionFound=false };
        }
    }
}
