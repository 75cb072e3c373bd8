using System;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Utilities;
using Prism.Mvvm;

namespace MSProjectUtilities.Fields
{
    /// <summary>
    /// MS Project field model
    /// </summary>
    public class MSPAssignmentField : BindableBase, IMSPField
    {
        /// <summary>
        /// Gets name of field.
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// Gets the assignment field constant.
        /// </summary>
        public PjAssignmentField AssignmentFieldConstant { get; private set; }

        /// <summary>
        /// Gets the data type.
        /// </summary>
        public MSPFieldDataType DataType { get; private set; }

        /// <summary>
        /// Gets the entity the field corresponds to.
        /// </summary>
        public MSPEntityType EntityType { get; private set; }

        /// <summary>
        /// Gets the primative data type of the field.
        /// </summary>
        public PrimativeFieldDataType BaseDataType { get; private set; }

        /// <summary>
        /// Gets the field constant.
        /// </summary>
        public PjField FieldConstant { get; private set; }

        /// <summary>
        /// Gets a value indicating whether this field is considered an enterprise field.
        /// </summary>
        /// <returns>true if this field is an enterprise field, false if not.</returns>
        public bool IsEnterprise { get; private set; }

        /// <summary>
        /// Gets a value indicating whether this is a null field.
        /// </summary>
        public bool IsNull { get; private set; }

        public string FullName { get; set; }

        public string DisplayName { get; set; }

        /// <summary>
        /// Assignment fields are mapped to their PjField equivalent first, because the type,
        /// enterprise and name lookups below all take a PjField.
        /// </summary>
        public MSPAssignmentField(PjAssignmentField fieldConst, Application prjApp)
        {
            // Unlike MSPField, this class has no null path: IsNull is always false and the field
            // name lookup is not guarded against exceptions.
            EntityType = MSPEntityType.Assignment;
            AssignmentFieldConstant = fieldConst;

            FieldConstant = MSPAssignmentUtilities.PjAssignmentFieldToPjField(fieldConst);
            DataType = MSPFieldHelper.GetMSPLocalFieldDataType(FieldConstant);
            BaseDataType = MSPFieldHelper.GetLocalFieldPrimativeDataType(FieldConstant);
            IsEnterprise = MSPFieldHelper.IsFieldAnEnterpriseField(FieldConstant);
            IsNull = false;
            SetName(prjApp);
        }

        /// <summary>
        /// Refreshes this instance.
        /// </summary>
        public void Refresh(Application prjApp)
        {
            SetName(prjApp);
        }

        /// <summary>
        /// Name comes from Project; FullName adds which usage view a custom assignment field
        /// belongs to, so custom fields read the same in both views stay apart, e.g. "Text1 (Task
        /// Usage)" and "Text1 (Resource Usage)".
        /// </summary>
        private void SetName(Application prjApp)
        {
            Name = prjApp.FixedFieldConstantToFieldName(FieldConstant);
            
            if (MSPAssignmentUtilities.IsAssignmentFieldCustom(AssignmentFieldConstant))
            {
                if (MSPAssignmentUtilities.IsAssignmentFieldFromTaskUsage(AssignmentFieldConstant))
                {
                    FullName = Name + " (Task Usage)";
                }
                else
                {
                    FullName = Name + " (Resource Usage)";
                }
            }
            else
            {
                FullName = Name;
            }

            // DisplayName is reset to FullName on every refresh, so any value a caller set is
            // overwritten.
            DisplayName = FullName;
        }

        /// <summary>
        /// Returns a <see cref="System.String" /> that represents this instance.
        /// </summary>
        /// <returns>A <see cref="System.String" /> that represents this instance.</returns>
        public override string ToString()
        {
            return FullName;
        }
    }
}
