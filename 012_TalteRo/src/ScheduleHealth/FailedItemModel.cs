/*
 * Builds the row model for an item that failed a schedule audit; its three properties carry
 * table-export column attributes that set header text and column order. Both factory overloads
 * copy a project task's name. They take the ID from the multi-project helper when one is given,
 * otherwise from the task itself. The second overload also fills in the failure reason.
 */
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using OfficeOpenXml.Attributes;

namespace TalteRo.ScheduleHealth
{
    public class FailedItemModel
    {
        /// <summary>
        /// Order values 1 to 3 fix the left-to-right column sequence of the exported table.
        /// </summary>
        [EpplusTableColumn(Header = "Unique ID", Order = 1)]
        public int UniqueID { get; private set; }
        [EpplusTableColumn(Header = "Name", Order = 2)]
        public string Name { get; private set; }
        [EpplusTableColumn(Header = "Condition", Order = 3)]
        public string FailedReason { get; set; }

        /// <summary>
        /// Returns null for a null task and leaves FailedReason null, which its public setter lets
        /// the caller fill in later.
        /// </summary>
        public static FailedItemModel FromMSPTask(Microsoft.Office.Interop.MSProject.Task t, IMSPIntegratedProjectHelper multiProjectHelper = null)
        {
            if (t != null)
            {
                var model = new FailedItemModel()
                {
                    Name = t.Name,
                };

                if (multiProjectHelper != null)
                {
                    model.UniqueID = multiProjectHelper.GetTaskUID(t);
                }
                else
                {
                    model.UniqueID = t.UniqueID;
                }

                return model;
            }

            return null;
        }

        public static FailedItemModel FromMSPTask(Microsoft.Office.Interop.MSProject.Task t, string failedReason, IMSPIntegratedProjectHelper multiProjectHelper = null)
        {
            if (t != null)
            {
                var model = new FailedItemModel()
                {
                    Name = t.Name,
                    FailedReason = failedReason
                };

                if (multiProjectHelper != null)
                {
                    model.UniqueID = multiProjectHelper.GetTaskUID(t);
                }
                else
                {
                    model.UniqueID = t.UniqueID;
                }

                return model;
            }

            return null;
        }
    }
}
