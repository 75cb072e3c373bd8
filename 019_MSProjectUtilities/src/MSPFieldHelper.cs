/*
 * Builds and caches a catalog of Microsoft Project custom fields, and maps single field constants
 * to an entity and to a corrected constant. The first call to RefreshCustomFields or to either
 * GetMSPFields overload starts a one-time load. That load gathers local fields for each data type
 * and entity from the running application, appends the enterprise fields saved by the project
 * server helper, and sorts the result. Later refreshes update local fields in place but replace
 * the enterprise entries completely. The static helpers use no instance state, and after Dispose
 * the instance should not be used.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Fields;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace MSProjectUtilities
{
    public partial class MSPFieldHelper : IMSPFieldHelper, IDisposable
    {
        /// <summary>
        /// COM application object taken from the wrapper at construction; every local field is
        /// built and refreshed against it.
        /// </summary>
        private Microsoft.Office.Interop.MSProject.Application _prjApp;

        /// <summary>
        /// Source of enterprise fields; both the initial load and every refresh ask it for its
        /// saved list.
        /// </summary>
        private ProjectServer.IProjectServerHelper _projectServerHelper;

        /// <summary>
        /// Guards LoadCustomFields so the catalog is filled once. It is set only after loading and
        /// sorting finish, and it is never cleared, not even by Dispose.
        /// </summary>
        private bool _loadedCustomFields = false;
         
         /// <summary>
         /// Empty until the first load, and reading this property directly does not start a load.
         /// Loading and refreshing assign a new sorted list, so a reference taken earlier keeps the
         /// old contents.
         /// </summary>
         public List<IMSPField> CustomFields { get; private set; } = new List<IMSPField>();

        /// <summary>
        /// Only stores references; no field data is read from Project until a method that needs the
        /// catalog is first called.
        /// </summary>
        public MSPFieldHelper(IMSPApp mspApp, ProjectServer.IProjectServerHelper projectServerHelper)
        {
            _prjApp = mspApp.Application;
            _projectServerHelper = projectServerHelper;
        }

        /// <summary>
        /// Fills the catalog from two sources: local fields for each data type for task and
        /// resource, then the enterprise fields from the server helper. Each call appends, so
        /// calling it twice would add every field again, which is why callers go through
        /// CheckIfCustomFieldsIsLoaded.
        /// </summary>
        private void LoadCustomFields()
        {
            //Load all custom fields. Enterprise and Non-Enterprise
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Text, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Text, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Number, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Number, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Flag, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Flag, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.OutlineCode, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.OutlineCode, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Start, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Start, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.BaselineStart, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.BaselineStart, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Finish, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Finish, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.BaselineFinish, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.BaselineFinish, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Duration, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Duration, PjFieldType.pjResource));

            // Baseline duration is collected for tasks only, and the Misc data type is never
            // loaded into the catalog.
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.BaselineDuration, PjFieldType.pjTask));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Cost, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Cost, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.BaselineCost, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.BaselineCost, PjFieldType.pjResource));

            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Date, PjFieldType.pjTask));
            CustomFields.AddRange(GetMSPLocalFields(_prjApp, MSPFieldDataType.Date, PjFieldType.pjResource));

            //Add Enterprise Custom Fields
            CustomFields.AddRange(_projectServerHelper.GetSavedEnterpriseFields());

            // Groups entries by entity, then data type, and within each group puts local fields
            // before enterprise ones because false sorts before true.
            CustomFields = CustomFields.OrderBy(f => f.EntityType).ThenBy(f => f.DataType).ThenBy(f => f.IsEnterprise).ToList();
            _loadedCustomFields = true;
        }

        private void CheckIfCustomFieldsIsLoaded()
        {
            if (!_loadedCustomFields)
            {
                LoadCustomFields();
            }
        }

        public void RefreshCustomFields()
        {
            // On a first call this loads everything, so the refresh below then repeats the work on
            // freshly loaded local fields.
            CheckIfCustomFieldsIsLoaded();

            // Both subsets are copied with ToList before CustomFields changes; removing items from
            // the list while a lazy Where query is still enumerating it would throw.
            var cLocalFields = CustomFields.Where(f => !f.IsEnterprise).ToList();
            var cEnterpriseFields = CustomFields.Where(f => f.IsEnterprise).ToList();
            cLocalFields.ForEach(f => { f.Refresh(_prjApp); });
            // Enterprise entries are dropped and fetched again rather than refreshed, so
            // enterprise field objects handed out earlier are no longer in the catalog afterwards.
            cEnterpriseFields.ForEach(f => CustomFields.Remove(f));
            CustomFields.AddRange(_projectServerHelper.GetSavedEnterpriseFields());
            // The re-sort is needed because the newly fetched enterprise fields are appended at
            // the end of the list.
            CustomFields = CustomFields.OrderBy(f => f.EntityType).ThenBy(f => f.DataType).ThenBy(f => f.IsEnterprise).ToList();
        }
         
         /// <summary>
         /// Returns a new list of cached fields for one data type and entity, task by default, so
         /// changing the result does not change the catalog. The entity check compares integer
         /// values, so a field's EntityType must use the same numbers as PjFieldType. For example,
         /// asking for Cost with pjResource returns the entries produced by the resource Cost call
         /// in the load.
         /// </summary>
         public List<IMSPField> GetMSPFields(MSPFieldDataType dataType, PjFieldType entityType = PjFieldType.pjTask)
         {
             CheckIfCustomFieldsIsLoaded();
             return CustomFields.Where(f => (int)f.EntityType == (int)entityType && f.DataType == dataType).ToList();
         }
         
         /// <summary>
         /// Same filter, but for a set of data types; an empty set yields an empty list.
         /// </summary>
         public List<IMSPField> GetMSPFields(HashSet<MSPFieldDataType> dataTypes, PjFieldType entityType = PjFieldType.pjTask)
         {
             CheckIfCustomFieldsIsLoaded();
             return CustomFields.Where(f => (int)f.EntityType == (int)entityType && dataTypes.Contains(f.DataType)).ToList();
         }
         
         /// <summary>
         /// Neither GetMSPField overload reads or loads the cached catalog; each builds a new field
         /// object through MSPField. This overload passes the application's Application property,
         /// while the by-name overload passes the application object itself.
         /// </summary>
         public IMSPField GetMSPField(PjField pjField) => MSPField.FromFieldConstant(pjField, _prjApp.Application);
         
         public IMSPField GetMSPField(string fieldName, PjFieldType fieldType) => MSPField.FromFieldName(fieldName, _prjApp, fieldType);

        /// <summary>
        /// Releases references without closing Project. The loaded flag stays set, so a later
        /// GetMSPFields or RefreshCustomFields call meets a null CustomFields instead of reloading.
        /// </summary>
        public void Dispose()
        {
            _prjApp = null;
            _projectServerHelper = null;
            CustomFields?.Clear();
            CustomFields = null;
        }

        /// <summary>
        /// Maps a task field's Text variant, or the sheet notes field, to its underlying field. For
        /// example, pjTaskBaseline3StartText becomes pjTaskBaseline3Start. Only constants that
        /// GetFieldEntity classifies as Task are considered, so resource and project constants come
        /// back unchanged.
        /// </summary>
        public static PjField GetCorrectedField(PjField pjField)
        {
            if (GetFieldEntity(pjField) == MSPEntityType.Task)
            {
                switch (pjField)
                {
                    case PjField.pjTaskStartText:
                        return PjField.pjTaskStart;
                    case PjField.pjTaskFinishText:
                        return PjField.pjTaskFinish;
                    case PjField.pjTaskDurationText:
                        return PjField.pjTaskDuration;
                    case PjField.pjTaskSheetNotes:
                        return PjField.pjTaskNotes;
                    case PjField.pjTaskBaselineStartText:
                        return PjField.pjTaskBaselineStart;
                    case PjField.pjTaskBaseline1StartText:
                        return PjField.pjTaskBaseline1Start;
                    case PjField.pjTaskBaseline2StartText:
                        return PjField.pjTaskBaseline2Start;
                    case PjField.pjTaskBaseline3StartText:
                        return PjField.pjTaskBaseline3Start;
                    case PjField.pjTaskBaseline4StartText:
                        return PjField.pjTaskBaseline4Start;
                    case PjField.pjTaskBaseline5StartText:
                        return PjField.pjTaskBaseline5Start;
                    case PjField.pjTaskBaseline6StartText:
                        return PjField.pjTaskBaseline6Start;
                    case PjField.pjTaskBaseline7StartText:
                        return PjField.pjTaskBaseline7Start;
                    case PjField.pjTaskBaseline8StartText:
                        return PjField.pjTaskBaseline8Start;
                    case PjField.pjTaskBaseline9StartText:
                        return PjField.pjTaskBaseline9Start;
                    case PjField.pjTaskBaseline10StartText:
                        return PjField.pjTaskBaseline10Start;
                    case PjField.pjTaskBaselineFinishText:
                        return PjField.pjTaskBaselineFinish;
                    case PjField.pjTaskBaseline1FinishText:
                        return PjField.pjTaskBaseline1Finish;
                    case PjField.pjTaskBaseline2FinishText:
                        return PjField.pjTaskBaseline2Finish;
                    case PjField.pjTaskBaseline3FinishText:
                        return PjField.pjTaskBaseline3Finish;
                    case PjField.pjTaskBaseline4FinishText:
                        return PjField.pjTaskBaseline4Finish;
                    case PjField.pjTaskBaseline5FinishText:
                        return PjField.pjTaskBaseline5Finish;
                    case PjField.pjTaskBaseline6FinishText:
                        return PjField.pjTaskBaseline6Finish;
                    case PjField.pjTaskBaseline7FinishText:
                        return PjField.pjTaskBaseline7Finish;
                    case PjField.pjTaskBaseline8FinishText:
                        return PjField.pjTaskBaseline8Finish;
                    case PjField.pjTaskBaseline9FinishText:
                        return PjField.pjTaskBaseline9Finish;
                    case PjField.pjTaskBaseline10FinishText:
                        return PjField.pjTaskBaseline10Finish;
                    case PjField.pjTaskBaseline1DurationText:
                        return PjField.pjTaskBaseline1Duration;
                    case PjField.pjTaskBaseline2DurationText:
                        return PjField.pjTaskBaseline2Duration;
                    case PjField.pjTaskBaseline3DurationText:
                        return PjField.pjTaskBaseline3Duration;
                    case PjField.pjTaskBaseline4DurationText:
                        return PjField.pjTaskBaseline4Duration;
                    case PjField.pjTaskBaseline5DurationText:
                        return PjField.pjTaskBaseline5Duration;
                    case PjField.pjTaskBaseline6DurationText:
                        return PjField.pjTaskBaseline6Duration;
                    case PjField.pjTaskBaseline7DurationText:
                        return PjField.pjTaskBaseline7Duration;
                    case PjField.pjTaskBaseline8DurationText:
                        return PjField.pjTaskBaseline8Duration;
                    case PjField.pjTaskBaseline9DurationText:
                        return PjField.pjTaskBaseline9Duration;
                    case PjField.pjTaskBaseline10DurationText:
                        return PjField.pjTaskBaseline10Duration;
                    // Task fields without a listed Text variant fall through and are returned as
                    // given.
                    default:
                        break;
                }
            }
            return pjField;
        }

        /// <summary>
        /// Classifies a constant by the decimal text of its integer value. Text starting with 188
        /// means Task, text starting with 205 means Resource, and anything else means Project. For
        /// instance, a value of 205000000 becomes "205000000", which yields Resource.
        /// </summary>
        public static MSPEntityType GetFieldEntity(PjField fieldConstant)
        {
            // The cast to int means the tests below see digits, not the enum member's name.
            string fieldString = ((int)fieldConstant).ToString();

            if (fieldString.Contains("pjTask") || fieldString.StartsWith("188"))
                return MSPEntityType.Task;

            else if (fieldString.Contains("pjResource") || fieldString.StartsWith("205"))
                return MSPEntityType.Resource;

            return MSPEntityType.Project;
        } 

        /// <summary>
        /// Builds local field objects for one data type and entity. Every type except Misc takes
        /// its constants from GetLocalFieldConstants and wraps each one with
        /// MSPField.FromFieldConstant. Misc uses fixed lists instead.
        /// </summary>
        public static List<IMSPLocalField> GetMSPLocalFields(Microsoft.Office.Interop.MSProject.Application prjApp, MSPFieldDataType dataType, PjFieldType entityType = PjFieldType.pjTask)
        {
            List<IMSPLocalField> lstFields = new List<IMSPLocalField>();

            if (dataType != MSPFieldDataType.Misc)
            {
                foreach (var constant in GetLocalFieldConstants(dataType, entityType))
                {
                    // The cast to IMSPLocalField throws InvalidCastException if the factory
                    // returns a field object that does not implement it.
                    IMSPLocalField mspField = (IMSPLocalField)MSPField.FromFieldConstant(constant, prjApp);
                    lstFields.Add(mspField);
                }
            }
            else
            {
                // Any entity other than pjTask, not only pjResource, gets the four resource fields
                // below.
                if(entityType == PjFieldType.pjTask)
                {
                    lstFields.Add((IMSPLocalField)MSPField.FromFieldConstant(PjField.pjTaskContact, prjApp));
                    lstFields.Add((IMSPLocalField)MSPField.FromFieldConstant(PjField.pjTaskNotes, prjApp));
                    lstFields.Add((IMSPLocalField)MSPField.FromFieldConstant(PjField.pjTaskPhysicalPercentComplete, prjApp));
                }
                else
                {
                    lstFields.Add((IMSPLocalField)MSPField.FromFieldConstant(PjField.pjResourceNotes, prjApp));
                    lstFields.Add((IMSPLocalField)MSPField.FromFieldConstant(PjField.pjResourceInitials, prjApp));
                    lstFields.Add((IMSPLocalField)MSPField.FromFieldConstant(PjField.pjResourceGroup, prjApp));
                    lstFields.Add((IMSPLocalField)MSPField.FromFieldConstant(PjField.pjResourceCode, prjApp));
                }
            }

            // The list is empty when GetLocalFieldConstants yields no constants for the requested
            // type and entity.
            return lstFields;
        }


    }
}
