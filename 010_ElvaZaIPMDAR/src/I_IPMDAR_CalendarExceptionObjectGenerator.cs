using Microsoft.Office.Interop.MSProject;

namespace ElvaZa.IPMDAR
{
    /// <summary>
    /// Split out so exception creation can be supplied or replaced apart from the other object
    /// builders.
    /// </summary>
    public interface I_IPMDAR_CalendarExceptionObjectGenerator
    {
        /// <summary>
        /// Returns every exception on the given calendar as an array, one object per date an
        /// exception falls on.
        /// </summary>
        IPMDAR_CalendarException[] CreateCalendarExceptionObjs(Calendar c);

    }
}
