/*
 * Gives the watchlist settings a readonly IMSPHelper, which can be assigned only in a constructor.
 */
using MSProjectUtilities;
namespace TalteRo.Statusing.Watchlist
{
    public partial class WatchlistSettings
    {
        private readonly IMSPHelper _mspHelper;
    }
}
