/*
 * Whether a path includes all dependencies or only those within driving slack.
 */
namespace TalteRo.DependencyAnalysis
{
    public enum PathDependencyRange
    {
        AllDependencies,
        DependenciesLessThanOrEqualToDrivingSlackValue
    }
}
