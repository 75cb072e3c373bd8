/*
 * Setting keys; AdditionalField1 to AdditionalField5 match the PjField properties of
 * IDependencyTracerSettings.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum DependencyTracerSetting
    {
        StartupDockPosition,
        AdditionalField1,
        AdditionalField2,
        AdditionalField3,
        AdditionalField4,
        AdditionalField5,
    }
}
