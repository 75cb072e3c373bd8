/*
 * Prism pub-sub event that carries the watchlist made current to its subscribers.
 */
using Prism.Events;
using TalteRo.Statusing.Watchlist;

namespace MibeTra.ViewModels
{
    public class CurrentWatchlistChanged : PubSubEvent<SingularWatchlist>
    { }
}
