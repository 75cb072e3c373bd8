/*
 * Exception that identifies a failed assignment by its task's unique ID and its resource name; no
 * message is passed to the base Exception.
 */
using System;

namespace ElvaZa.IPMDAR
{
    public class SPDAssignmentException : Exception
    {
        public int TaskUniqueID
        {
            get;
        }

        public string ResourceName
        {
            get;
        }

        public SPDAssignmentException(int taskUid, string resourceName)
        {
            TaskUniqueID = taskUid;
            ResourceName = resourceName;
        }
    }
}
