/*
 * Declares the field contracts: a common description of an MS Project field, extended separately
 * for enterprise fields and for local fields.
 */
using MSProject = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Fields
{
    public interface IMSPField
    {
        string FullName { get; set; }
        string DisplayName { get; set; }
        MSPFieldDataType DataType { get; }
        PrimativeFieldDataType BaseDataType { get; }
        MSPEntityType EntityType { get; }
        MSProject.PjField FieldConstant { get; }
        string Name { get; }
        bool IsEnterprise { get; }
        bool IsNull { get; }

        string ToString();
        void Refresh(MSProject.Application prjApp);
    }

    public interface IMSPEnterpriseField : IMSPField
    {
        /// <summary>
        /// Redeclares DataType with a setter; a caller holding only an IMSPField still sees just
        /// the getter.
        /// </summary>
        new MSPFieldDataType DataType { get; set; }
        string Department { get; set; }
    }

    public interface IMSPLocalField : IMSPField
    {
        string CustomName { get; }
    }
}
