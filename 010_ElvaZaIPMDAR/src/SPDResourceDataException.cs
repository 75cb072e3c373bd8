/*
 * Exception recording the unique ID of the resource whose data failed.
 */
using System;

namespace ElvaZa.IPMDAR
{
    public class SPDResourceDataException : Exception
    {
        public int ResourceUniqueID
        {
            get;
        }

        public SPDResourceDataException(int uid)
        {
            ResourceUniqueID = uid;
        }
    }
}
