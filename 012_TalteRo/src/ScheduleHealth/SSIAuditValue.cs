/*
 * Holds the source of a criterion's comparison value, either a task field or a fixed string,
 * chosen by Rule.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;

namespace TalteRo.ScheduleHealth
{
    public class SSIAuditValue
    {
        public BRASATECAuditValueRule Rule { get; set; }
        public PjField ProjectField { get; set; }
        public string StringValue { get; set; }
    }
}
