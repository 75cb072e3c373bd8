/*
 * Treats watchlist items as equal when their UniqueIDs match, ignoring all other properties, so
 * hashing keeps one item per task.
 */
using System.Collections.Generic;

namespace TalteRo.Statusing.Watchlist
{
  public class WatchlistItemComparer : IEqualityComparer<WatchlistItem>
  {
    public bool Equals(WatchlistItem x, WatchlistItem y)
    {
      if(x.UniqueID == y.UniqueID)
      {
        return true;
      }
      return false;
    }

    public int GetHashCode(WatchlistItem obj)
    {
      return obj.UniqueID.GetHashCode();
    }
  }
}
