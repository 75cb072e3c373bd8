/*
 * Show All group-clearing options; Dispose is declared directly, not through IDisposable.
 */
namespace TalteRo
{
    public interface IShowAllSettings
    {
        bool AskToClearGroupOnShowAll { get; set; }

        bool ClearGroupOnShowAll { get; set; }

        void Dispose();
    }
}
