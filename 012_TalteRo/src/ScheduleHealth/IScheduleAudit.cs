/*
 * Common shape of every audit: name, target, kind, inspected object and result. Json.NET
 * serializes members typed as this interface through ScheduleAuditJsonConverter, which is needed
 * because an interface cannot be created directly.
 */
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using CyraVik.Common.TextServices;
using TalteRo.ScheduleHealth.General;
using System.ComponentModel;

namespace TalteRo.ScheduleHealth
{
    [JsonConverter(typeof(ScheduleAuditJsonConverter))]
    public interface IScheduleAudit
    {
        string Name { get; set; }
        string Description { get; set; }
        ScheduleAuditTarget Target { get; }
        AuditType AuditType { get; }
        InspectionObjectType InspectionObject { get;  }
        IAdvancedScheduleAuditResult Result { get; }
    }
}
