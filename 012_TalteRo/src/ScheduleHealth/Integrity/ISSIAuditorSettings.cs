/*
 * Integrity audit settings that can also log notes into a chosen Project field.
 */
using MSProj = Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;

namespace TalteRo.ScheduleHealth.Integrity
{
    public interface ISSIAuditorSettings : IScheduleHealthSettings
    {
        bool LogNotes { get; set; }
        MSProj.PjField LogNotesField { get; set; }
    }
}
