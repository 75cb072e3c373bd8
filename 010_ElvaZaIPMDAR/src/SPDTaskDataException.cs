/*
 * Exception recording the unique ID of the task whose data failed.
 */
using System;

namespace ElvaZa.IPMDAR
{
    public class SPDTaskDataException : Exception
    {
        public int TaskUniqueID
        {
            get;
        }

        public SPDTaskDataException(int uid)
        {
            TaskUniqueID = uid;
        }
    }
}
