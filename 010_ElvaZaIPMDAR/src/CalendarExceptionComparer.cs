/*
 * Treats two calendar exceptions as equal when their CalendarID and ExceptionDate both match,
 * ignoring any other fields, for use with hash-based collections.
 */
using System.Collections.Generic;

namespace ElvaZa.IPMDAR
{
    public class CalendarExceptionComparer : IEqualityComparer<IPMDAR_CalendarException>
    {
        public bool Equals(IPMDAR_CalendarException x, IPMDAR_CalendarException y)
        {
            if (x.CalendarID != y.CalendarID)
            {
                return false;
            }
            
            if (x.ExceptionDate != y.ExceptionDate)
            {
                return false;
            }

            return true;
        }

        public int GetHashCode(IPMDAR_CalendarException obj)
        {
            // Hashes the same two fields that Equals compares, so equal exceptions always hash
            // alike.
            return obj.CalendarID.GetHashCode() ^ obj.ExceptionDate.GetHashCode();
        }
    }
}
