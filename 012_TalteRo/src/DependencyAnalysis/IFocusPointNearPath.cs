/*
 * A near path derived from a parent path, with its selection option.
 */
namespace TalteRo.DependencyAnalysis
{
    public interface IFocusPointNearPath : IFocusPointTaskPath
    {
        IFocusPointTaskPath ParentPath { get; }
        NearDrivingPathOption PathOption { get; set; }
    }
}
