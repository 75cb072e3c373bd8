/*
 * Base for multi-project tools sharing handoff settings in BaseOptions.
 */
namespace TalteRo.MultiProject
{
    public interface IMultiProjectToolBase
    {
        IMultiProjectHandoffSettings BaseOptions { get; set; }

    }
}
