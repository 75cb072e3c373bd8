/*
 * Builds one row that describes the link between a selected parent task and one of its
 * predecessors or successors. The fixed columns are typed properties. Extra columns live in a
 * private name-to-value dictionary that DynamicObject exposes, so dynamic code can read them as if
 * they were properties. The factory fills the fixed columns from the parent and the link, then
 * reads each requested extra field from the linked task.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using System;
using System.Collections.Generic;
using System.Dynamic;

namespace MibeTra.Models
{
    public class DependencyExcelModel : DynamicObject
    {
        /// <summary>
        /// Stores only members added at run time; dynamic access to a declared property binds to
        /// that property first, and only unknown names reach this dictionary.
        /// </summary>
        private readonly Dictionary<string, object> _properties = new Dictionary<string, object>();
        public string ParentTaskName { get; set; }
        public int ParentTaskID { get; set; }
        public int ParentTaskUniqueID { get; set; }
        public MSPDependencyDirection DependencyDirection { get; set; }
        public int DependencyID { get; set; }
        public int DependencyUniqueID { get; set; }
        public string DependencyName { get; set; }
        public MSPTaskLinkType DependencyRelationshipType { get; set; }
        public string DependencyLag { get; set; }
        public string DependencyDrivingSlack { get; set; }

        public override bool TryGetMember(
            GetMemberBinder binder, out object result)
        {
            // An unknown name returns false, so the C# dynamic binder throws a
            // RuntimeBinderException.
            return _properties.TryGetValue(binder.Name, out result);
        }
        public override bool TrySetMember(
            SetMemberBinder binder, object value)
        {
            AddProperty(binder.Name, value);
            return true;
        }
        public void AddProperty(string name, object value)
        {
            // Indexer assignment means a repeated name overwrites the earlier value instead of
            // throwing.
            _properties[name] = value;
        }
        public static DependencyExcelModel FromMSPTaskDependency(
                SelectedDependencyTracerTask selectedT,
                MSPTaskDependency dep,
                MSPDependencyDirection depDir,
                IEnumerable<IMSPField> additionalFields)
        {
            // A null selected task or dependency gives null, not an empty row.
            if (selectedT == null || dep == null) { return null; }
            DependencyExcelModel dem = new DependencyExcelModel();
            // int.Parse throws if an ID string is empty or not numeric.
            dem.ParentTaskID = int.Parse(selectedT.ID);
            dem.ParentTaskName = selectedT.Name;
            dem.ParentTaskUniqueID = int.Parse(selectedT.UniqueID);
            dem.DependencyDirection = depDir;
            Task t = null;
            // The direction picks which end of the link is the dependency: From for a predecessor,
            // To for a successor. Any other direction leaves the dependency IDs at 0, its name
            // null and t null.
            if(depDir == MSPDependencyDirection.Predecessor)
            {
                dem.DependencyID = int.Parse(dep.FromID);
                dem.DependencyUniqueID = int.Parse(dep.FromUID);
                dem.DependencyName = dep.FromName;
                t = dep.From;
            }
            if(depDir == MSPDependencyDirection.Successor)
            {
                dem.DependencyID = int.Parse(dep.ToID);
                dem.DependencyUniqueID = int.Parse(dep.ToUID);
                dem.DependencyName = dep.ToName;
                t = dep.To;
            }
            dem.DependencyRelationshipType = dep.Type;
            dem.DependencyLag = dep.FormattedLag;
            dem.DependencyDrivingSlack = dep.DrivingSlack;
            // Without a linked task, no extra columns are added.
            if(t == null) { return dem; }
            foreach(IMSPField f in additionalFields)
            {
                // Fields that report IsNull are skipped. A field whose read throws is still added,
                // with an empty string as its value.
                if (!f.IsNull)
                {
                    string fValue = string.Empty;
                    try
                    {
                        fValue = t.GetField(f.FieldConstant);
                    }
                    catch (Exception) { }
                    // The display name becomes the member name, so two fields with the same
                    // display name keep only the last value.
                    dem.AddProperty(f.DisplayName, fValue);
                }
            }
            return dem;
        }
    }
}
