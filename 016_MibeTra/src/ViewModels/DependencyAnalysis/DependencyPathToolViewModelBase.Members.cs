/*
 * Gives path tool view models their readonly region name, logger, settings, aggregator and region
 * manager, and a hook and unhook pair that toggles through TurnEventsOn and TurnEventsOff: once
 * hooked, the model waits for off; once unhooked by it, it waits for on.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common.Events;
using CyraVik.Common.Logging;
using TalteRo.DependencyAnalysis;

namespace MibeTra.ViewModels.DependencyAnalysis
{
    public abstract partial class DependencyPathToolViewModelBase<T>
    {
        protected readonly string _regionName;
        protected readonly ISSILogger _logger;
        protected readonly T _pathSettings;
        protected readonly IEventAggregator _ea;
        protected readonly IRegionManager _rm;
        private object _selectedView;
        private DelegateCommand _runPathAnalsisCommand;

        /// <summary>
        /// Follows window switches; while the add-in turns events off, waits for TurnEventsOn to hook again.
        /// </summary>
        public virtual void HookupEvents()
        {
            if (EventsHookedUp)
                return;
            _prjEvents = _mspHelper.Application;
            _activePrj = _mspHelper.Application.ActiveProject;
            _prjEvents.WindowActivate += _prjEvents_WindowActivate;
            // Trace: while hooked, TurnEventsOff calls UnhookEvents, which subscribes to
            // TurnEventsOn; that message calls HookupEvents, which drops its own subscription here
            // and listens for off again.
            _ea.GetEvent<TurnEventsOn>().Unsubscribe(HookupEvents);
            _ea.GetEvent<TurnEventsOff>().Subscribe(UnhookEvents);
            EventsHookedUp = true;
        }

        public virtual void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;
            _prjEvents.WindowActivate -= _prjEvents_WindowActivate;
            _ea.GetEvent<TurnEventsOff>().Unsubscribe(UnhookEvents);
            _ea.GetEvent<TurnEventsOn>().Subscribe(HookupEvents);
            EventsHookedUp = false;
        }
    }
}
