/*
 * Prism module registering statusing tools. The watchlist tool is one shared instance, and the
 * date-picker settings interface resolves to a new end-date adjustment settings object each time.
 */
using Prism.Ioc;
using Prism.Mvvm;
using Prism.Modularity;
using TalteRo.Statusing;
using TalteRo.Statusing.Watchlist;

namespace TalteRo.Modules
{
    public class StatusingModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.RegisterSingleton<IWatchlistTool, WatchlistTool>();
            containerRegistry.Register<IDatePickerFormSettings, AdjustTaskEndDateSettings>();
        }
    }
}
