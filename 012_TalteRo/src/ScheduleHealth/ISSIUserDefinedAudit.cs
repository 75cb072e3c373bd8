/*
 * User-defined audits hold a list of criteria; AuditType distinguishes user-defined, built-in and
 * DCMA audits.
 */
using System.Collections.Generic;

namespace TalteRo.ScheduleHealth
{
    public interface ISSIUserDefinedAudit : IScheduleAudit
    {
        List<SSIAuditCriteria> AuditCriteria { get; set; }
    }

    public enum AuditType
    {
        UserDefined,
        BRASATECBuiltIn,
        DCMA
    }
}
