using Microsoft.Office.Interop.MSProject;
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    /// <summary>
    /// Builds each record type of the data set from one Microsoft Project object at a time; the
    /// caller does the iteration.
    /// </summary>
    public interface I_IPMDAR_ObjectGenerator : I_IPMDAR_CalendarExceptionObjectGenerator
    {
        IPMDAR_Calendar CreateIPMDARCalendarObj(Calendar c);

        IPMDAR_CalendarWorkshift[] CreateCalendarWorkshiftObjs(Calendar c);

        IPMDAR_ProjectScheduleData CreateProjectScheduleDataObj(Project prj);

        /// <summary>
        /// Reads one built-in document property of the project and stores it under the given custom
        /// field slot.
        /// </summary>
        IPMDAR_ProjectCustomFieldValue CreateProjectCustomFieldValue(Project prj, IPMDARCustomFieldID customFieldID, MSProjectUtilities.MSPBuiltInDocProp field);

        IPMDAR_SourceSoftwareMetadata CreateSourceSoftwareMetadataObj();

        /// <summary>
        /// The taskID passed to the task builders should be the value from GetTaskUID, so records
        /// for the same task share one key.
        /// </summary>
        IPMDAR_TaskConstraint CreateTaskConstraintObj(Task t, string taskID);

        /// <summary>
        /// Deadlines and leveling delays are emitted as constraint records of their own, separate
        /// from the task's regular constraint.
        /// </summary>
        IPMDAR_TaskConstraint CreateTaskConstraintDeadlineObj(Task t, string taskID);

        IPMDAR_TaskConstraint CreateTaskConstraintLevelingDelayObj(Task t, string taskID);

        IPMDAR_Task CreateTaskObj(Task t, string taskID);

        IPMDAR_TaskOutlineNode CreateTaskOutlineNodeObj(Task t, string taskID);

        /// <summary>
        /// The predecessor is passed as a Task but the successor only by its ID, so the successor's
        /// UID must already be known to the caller.
        /// </summary>
        IPMDAR_TaskRelationship CreateTaskRelationshipObj(Task predSourceTask, string successorTaskID, TaskDependency tDep);

        IPMDAR_TaskScheduleDataRecord CreateTaskScheduleDataObj(Task t, string taskID);

        /// <summary>
        /// Maps one Project field onto one of the ten custom field slots; NONE means no slot is
        /// assigned.
        /// </summary>
        IPMDAR_TaskCustomFieldValue CreateTaskCustomFieldValue(Task t, string taskID, IPMDARCustomFieldID customFieldID, PjField field);

        IPMDAR_ResourceAssignment CreateResourcesAssignmentObj(Assignment a, string taskID);

        /// <summary>
        /// The resourceID should come from GetResourceUID so custom field and assignment records
        /// match this resource.
        /// </summary>
        IPMDAR_Resource CreateResourcesObj(Resource r, string resourceID);

        IPMDAR_ResourceCustomFieldValue CreateResourceCustomFieldValue(Resource r, string resourceID, IPMDARCustomFieldID customFieldID, PjField field);

        /// <summary>
        /// Gets the TaskID field for a given Task.
        /// TaskID is the "Task Universally Unique Identifier" and
        /// it should be included in the Custom Field to identify
        /// the value associated with the unique task. The example
        /// provided in the IPMDAR documentation uses the "Task UID".
        /// If none exists, the task's unique ID from the multi-project helper is used.
        /// </summary>
        /// <param name="t">Target task to retrieve a UID for</param>
        /// <returns>UID for the taks</returns>
        string GetTaskUID(Task t);
        /// <summary>
        /// Gets the ResourceID field for a given Resource.
        /// ResourceID is the "Resource Universally Unique Identifier" and
        /// it should be included in the Custom Field to identify
        /// the value associated with the unique resource. The example
        /// provided in the IPMDAR documentation uses the "Resource UID".
        /// The resource's unique ID from the multi-project helper is used.
        /// </summary>
        /// <param name="r">Target resource to retrieve a UID for</param>
        /// <returns>UID for the resource</returns>
        string GetResourceUID(Resource r);
    }
}
