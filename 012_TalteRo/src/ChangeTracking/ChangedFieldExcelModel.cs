/*
 * Builds a spreadsheet row for one changed task field. The row gives the field a readable name and
 * shows its original and new values.
 */
namespace TalteRo.ChangeTracking
{
    using Microsoft.Office.Interop.MSProject;
    using MSProjectUtilities;
    using MSProjectUtilities.Fields;
    using OfficeOpenXml.Attributes;
    using TalteRo.ChangeTracking.ExcelModels;
    using TalteRo.ChangeTracking.Tasks;

    public class ChangedFieldExcelModel : TrackedChildChangeExcelModelBase
    {
        /// <summary>
        /// In this class the columns are ordered 1, 3 and 4; order 2 is not assigned here.
        /// </summary>
        [EpplusTableColumn(Header = "Field Name", Order = 1)]
        public string FieldName { get; set; }

        [EpplusTableColumn(Header = "Original Value", Order = 3)]
        public string OriginalValue { get; set; }

        [EpplusTableColumn(Header = "New Value", Order = 4)]
        public string NewValue { get; set; }


        public static ChangedFieldExcelModel FromChangedTaskField(Application prjApp, ChangedFieldValue<IEditablePrjTask> changedTField)
        {
            // The field name comes from the MSPField lookup when it finds the constant. Otherwise
            // the PjField enum member name is used, so an unmatched constant still shows up as its
            // enum name.
            var msField = MSPField.FromFieldConstant((PjField)changedTField.RecordedField, prjApp);
            var fieldName = ((PjField)changedTField.RecordedField).ToString();
            if (msField != null)
            {
                fieldName = msField.FullName;
            }

            return new ChangedFieldExcelModel()
            {
                ParentTrackingUniqueID = changedTField.Parent.TrackingUniqueID,
                FieldName = fieldName,
                OriginalValue = changedTField.OriginalValue,
                NewValue = changedTField.CurrentValue,
                ChangeMessage = changedTField.ChangeMessage,
                ChangeNumber = changedTField.ChangeNumber
            };
        }
    }

}
