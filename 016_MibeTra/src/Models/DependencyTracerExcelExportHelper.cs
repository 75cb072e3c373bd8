/*
 * Turns the dependencies of a selected task into export rows, each a dictionary from column header
 * to value. CreateExportValuesDictionaries walks a list of links and calls
 * CreateExportValuesDictionary once per link. That method writes the parent-task columns, the
 * direction, the linked task's ID, unique ID and name, and the link's type, lag and driving slack.
 * It then adds extra field columns read from the linked task.
 */
using Exception = System.Exception;
using MibeTra.ViewModels;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using CyraVik.Common.TextServices;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace MibeTra.Models
{
    public class DependencyTracerExcelExportHelper
    {
        #region Constructors
        public DependencyTracerExcelExportHelper()
        {

        }
        #endregion
        #region Enumeration
        private enum _dependencyTracerTable : int
        {
            selectedTask = 0,
            predecessors = 1,
            successors = 2
        }
        /// <summary>
        /// The type converter lets these values be shown as their Description text, for example
        /// Relationship Type.
        /// </summary>
        [System.ComponentModel.TypeConverter(typeof(EnumDescriptionTypeConverter))]
        private enum _dependencyField
        {
            [System.ComponentModel.Description("Relationship Type")]
            type,
            [System.ComponentModel.Description("Lag")]
            lag,
            [System.ComponentModel.Description("Driving Slack")]
            drivingSlack
        }
        #endregion
        private void CreateXLSheet(DependencyFilterType exportType)
        {

        }
        private IEnumerable<IDictionary<string, object>> CreateExportValuesDictionaries(
            IEnumerable<MSPTaskDependency> deps,
            SelectedDependencyTracerTask parent,
            MSPDependencyDirection depDir)
        {
            List<IDictionary<string, object>> exportValues =
                new List<IDictionary<string, object>>();
            // A null list or parent gives an empty list, not null, so callers can enumerate the
            // result directly.
            if (deps == null || parent == null) { return exportValues; }
            foreach (MSPTaskDependency dep in deps)
            {
                // Rows follow the input order. A null dependency in the list gives an empty
                // dictionary rather than being skipped.
                exportValues.Add(CreateExportValuesDictionary(
                    dep, parent, depDir));
            }
            return exportValues;
        }
        private IDictionary<string, object> CreateExportValuesDictionary(
            MSPTaskDependency dep,
            SelectedDependencyTracerTask parent,
            MSPDependencyDirection depDir)
        {
            IDictionary<string, object> exportValues =
                new Dictionary<string, object>();
            if (dep == null || parent == null) { return exportValues; }

            // Keys are column headers, and Add throws on a duplicate key, so each header can
            // appear only once per row.
            exportValues.Add("Parent Task ID", parent.ID);
            exportValues.Add("Parent Task Unique ID", parent.UniqueID);
            exportValues.Add("Parent Task Name", parent.Name);
            exportValues.Add("Dependency Direction", depDir.DescriptionAttr());
            int did = 0;
            int duid = 0;
            string dname = string.Empty;
            Task d = null;
            // Predecessor takes the From end and Successor the To end. Any other direction leaves
            // the ID and unique ID at 0 and the name empty, and no extra fields are read.
            if(depDir == MSPDependencyDirection.Predecessor)
            {
                // int.Parse throws if an ID string is empty or not numeric.
                did = int.Parse(dep.FromID);
                duid = int.Parse(dep.FromUID);
                dname = dep.FromName;
                d = dep.From;
            }
            if(depDir == MSPDependencyDirection.Successor)
            {
                did = int.Parse(dep.ToID);
                duid = int.Parse(dep.ToUID);
                dname = dep.ToName;
                d = dep.To;
            }
            exportValues.Add("Dependency ID", did);
            exportValues.Add("Dependency Unique ID", duid);
            exportValues.Add("Dependency Name", dname);
            exportValues.Add("Dependency Relationship Type", dep.Type.DescriptionAttr());
            exportValues.Add("Dependency Lag", dep.FormattedLag);
            exportValues.Add("Dependency Driving Slack", dep.DrivingSlack);
            if(d == null) { return exportValues; }
            // GetType reflects over the runtime type, so it also finds public IMSPField properties
            // named Dependency… that a derived type declares, and reads their current values from
            // this instance.
            List<IMSPField> depFields = 
                this.GetType().GetProperties().Where(x =>
                    x.PropertyType == typeof(IMSPField) && x.Name.StartsWith("Dependency"))
                        .Select(x => 
                            x.GetValue(this) as IMSPField).ToList();
            foreach(IMSPField f in depFields)
            {
                // Fields that report IsNull are skipped. A field whose read throws is still
                // exported, with an empty string.
                if (!f.IsNull)
                {
                    string fValue = string.Empty;
                    try
                    {
                        fValue = d.GetField(f.FieldConstant);
                    }
                    catch (Exception) { }
                    // The header is Dependency plus the display name. Add throws if that header
                    // already exists, for example when a field's display name is Lag.
                    exportValues.Add($"Dependency {f.DisplayName}", fValue);
                }
            }
            return exportValues;
        }
    }
}
