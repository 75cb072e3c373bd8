/*
 * Adds a task to the first watch of a new project watchlist, moves its finish, refreshes, and
 * checks the delta recorded.
 */
using System;
using TalteRo.Statusing.Watchlist;
using Xunit;

namespace TalteRo.Tests
{
    public class StatusingTests : AddIn
    {
        [Fact]
        public void Watchlist_RecordsTheSlipOfAWatchedTask()
        {
            var watch = Resolve<IWatchlistTool>().AddProjectWatchlistCollection(Prj).Watch1;
            var task = T("Integration");
            watch.Items.Add(WatchlistItem.FromTask(task, watch));

            task.Finish = new DateTime(2025, 2, 6, 17, 0, 0);
            watch.Refresh();

            var item = watch.Items[0];
            Assert.Equal(new DateTime(2025, 2, 5, 17, 0, 0), item.InitialDate);
            // The finish moved one day later than the first date, which gives -480 minutes shown
            // as -1d, so a later finish counts as negative.
            Assert.Equal(-480, item.MinutesDelta);
            Assert.Equal("-1d", item.DeltaString);
        }
    }
}
