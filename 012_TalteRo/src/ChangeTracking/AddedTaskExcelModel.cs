/*
 * Turns an added project task into a spreadsheet row model. It copies the task's IDs, change
 * message and change number, and picks a display name for the row.
 */
namespace TalteRo.ChangeTracking
{
    using OfficeOpenXml.Attributes;
    using TalteRo.ChangeTracking;
    using TalteRo.ChangeTracking.ExcelModels;
    using TalteRo.ChangeTracking.Tasks;
    using static Microsoft.Office.Interop.MSProject.PjField;

    public class AddedTaskExcelModel : TrackedTaskExcelModel
    {
        /// <summary>
        /// The name becomes the third column of the EPPlus table.
        /// </summary>
        [EpplusTableColumn(Order = 3)]
        public string Name { get; set; }

        public static AddedTaskExcelModel FromAddedPrjTask(AddedPrjTask addedTask)
        {
            var addedTaskModel = new AddedTaskExcelModel()
            {
                NativeUniqueID = addedTask.NativeUniqueID,
                TrackingUniqueID = addedTask.TrackingUniqueID,
            };
            ChangedFieldValue<IEditablePrjTask> nameChangedValue = null;
            // Looks up a recorded change of the task-name field, keyed by the PjField constant
            // cast to int. If no such change is recorded, TryGetValue leaves nameChangedValue
            // null.
            addedTask.ChangedFieldValues.TryGetValue((int)pjTaskName, out nameChangedValue);
            addedTaskModel.ChangeMessage = addedTask.ChangeMessage;
            if (nameChangedValue != null)
            {
                addedTaskModel.Name = nameChangedValue.CurrentValue;
            }
            else
            {
                // With no recorded name change, the row shows the task's TrackingUniqueID as its
                // name, so the added task is still identifiable in the sheet.
                addedTaskModel.Name = addedTask.TrackingUniqueID;
            }
            addedTaskModel.ChangeNumber = addedTask.ChangeNumber;
            return addedTaskModel;
        }
    }
}
