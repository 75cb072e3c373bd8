/*
 * Turns one recorded assignment field change into a row for an EPPlus table, adding resource name
 * and resource unique ID columns to the inherited change columns. The field's display name comes
 * from Project through the interop application, and falls back to the enum member name when that
 * COM call fails.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Utilities;
using OfficeOpenXml.Attributes;
using TalteRo.ChangeTracking.Assignments;

namespace TalteRo.ChangeTracking.ExcelModels
{
    public class ChangedAssignmentFieldExcelModel : ChangedFieldExcelModel
    {
        [EpplusTableColumn(Header = "Resource Name", Order = 3)]
        public string ParentResourceName { get; set; }
        [EpplusTableColumn(Header = "Resource Unique Id", Order = 4)]
        public int ParentResourceUniqueID { get; set; }

        public static ChangedAssignmentFieldExcelModel FromChangedAssignmentField(Application prjApp, ChangedFieldValue<IEditablePrjAssignment> changedAField)
        {
            string pjFieldName;
            try
            {
                // The assignment field constant is first mapped to the general field constant,
                // because that is the form FieldConstantToFieldName is given.
                pjFieldName = prjApp.FieldConstantToFieldName(MSPAssignmentUtilities.PjAssignmentFieldToPjField((PjAssignmentField)changedAField.RecordedField));
            }
            catch (System.Runtime.InteropServices.COMException)
            {
                // On a COMException the row still gets a label, the enum name, instead of aborting
                // the export.
                pjFieldName = ((PjAssignmentField)changedAField.RecordedField).ToString();
            }

            ChangedAssignmentFieldExcelModel model = new ChangedAssignmentFieldExcelModel() {
                ChangeMessage = changedAField.ChangeMessage,
                NewValue = changedAField.CurrentValue,
                OriginalValue = changedAField.OriginalValue,
                ParentResourceName = changedAField.Parent.ResourceName,
                ParentResourceUniqueID = changedAField.Parent.ResourceNativeUniqueID,
                ParentTrackingUniqueID = changedAField.Parent.Parent.TrackingUniqueID,
                FieldName = pjFieldName,
                ChangeNumber = changedAField.ChangeNumber
            };

            return model;
        }
    }
}
