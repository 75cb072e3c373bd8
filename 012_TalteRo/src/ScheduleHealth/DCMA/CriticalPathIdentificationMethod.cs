/*
 * Three ways to find the critical path: the Critical field, an explicit item, or the selection.
 */
namespace TalteRo.ScheduleHealth.DCMA
{
    public enum CriticalPathIdentificationMethod
    {
        MSProjectCriticalField,
        ExplicitItem,
        SelectedItem
    }
}
