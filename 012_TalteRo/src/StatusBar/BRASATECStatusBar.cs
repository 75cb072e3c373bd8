/*
 * Shows a status bar summary of the selected tasks in Microsoft Project: how many there are, their
 * total remaining work in hours, and their total remaining cost. The TurnedOn setter is the single
 * switch. It writes or clears the status bar text, hooks or unhooks events, and stores the choice
 * in the registry, but it skips all of these while the constructor is running. On a task selection
 * change, the handler rebuilds the text whenever the bar is on. Dispose unhooks the events and
 * drops the application reference.
 */
using MSProjectUtilities;
using Prism.Events;
using CyraVik.Common;
using CyraVik.Common.Events;
using CyraVik.Common.Registry;
using System;
using System.Linq;
using MProject = Microsoft.Office.Interop.MSProject;

namespace TalteRo.StatusBar
{
    public partial class BRASATECStatusBar : ISSIStatusBar, IHasEvents, IDisposable
    {
        /// <summary>
        /// Compared with the selection type that WindowSelectionChange passes in; other selection
        /// types leave the bar as it is.
        /// </summary>
        private const int TaskSelectionType = 0;

        private MProject.Application _prjApp;
        private readonly IAldeTix _brasatecApp;
        private readonly IEventAggregator _eventAggregator;

        /// <summary>
        /// True only during the constructor, so the stored TurnedOn value can be loaded without
        /// writing it back or touching the status bar.
        /// </summary>
        private bool _initializing;

        private string _regPath;

        private bool _turnedOn;

        public bool EventsHookedUp { get; private set; }

        public bool TurnedOn
        {
            get => _turnedOn;
            set
            {
                _turnedOn = value;
                if (!value)
                {                  
                    if (!_initializing)
                    {
                        _prjApp.StatusBar = string.Empty;
                        UnhookEvents();
                        RegistryHelper.SaveRegistryKeyValue(_regPath, "TurnedOn", value);
                    }
                }
                else
                {
                    if (!_initializing)
                    {
                        _prjApp.StatusBar = GetStatusBarString();
                        HookupEvents();
                        RegistryHelper.SaveRegistryKeyValue(_regPath, "TurnedOn", value);
                    }
                }
            }
        }
        /// <summary>
        /// The registry default depends on whether the application is connected to Project Server:
        /// it is on when not connected. A connected application is always forced off, whatever the
        /// stored value.
        /// </summary>
        public BRASATECStatusBar(IMSPApp mspApp, IAldeTix brasatecApp, IEventAggregator eventAggregator)
        {
            _initializing = true;
            _prjApp = mspApp.Application;
            _brasatecApp = brasatecApp;
            _eventAggregator = eventAggregator;            
            _regPath = $"{_brasatecApp.BaseRegistryPath}\\Default Settings\\Default Status Bar Settings";
            SetupRegistrySettings();
            TurnedOn = RegistryHelper.GetRegistryKeyValue(_regPath, "TurnedOn", !_prjApp.IsConnectedToProjectServer());
      
            if(_prjApp.IsConnectedToProjectServer())
            {
                TurnedOn = false;
            }

            // Events are hooked even when the bar is off; the selection handler checks TurnedOn
            // before writing.
            HookupEvents();
            _initializing = false;
        }

        private void SetupRegistrySettings()
        {
            RegistryHelper.CreateRegistryPath(_regPath);
            RegistryHelper.CreateRegistryKey(_regPath, "TurnedOn", true);
        }
        public void ToggleStatusBar()
        {
            TurnedOn = !TurnedOn;
        }
        /// <summary>
        /// Returns an empty string when there is no selection, when there are no tasks in it, or
        /// when counting them throws.
        /// </summary>
        private string GetStatusBarString()
        {
            if (_prjApp.ActiveSelection == null)
            {
                return string.Empty;
            }

            if (_prjApp.ActiveSelection.Tasks == null)
            {
                return string.Empty;
            }

            bool goodSelection = true;
            int numberOfSelectedTasks = 0;

            try
            {
                numberOfSelectedTasks = _prjApp.ActiveSelection.Tasks.Count;
            }
            catch (Exception e)
            {
                goodSelection = false;
            }


            if(!goodSelection)
            {
                return string.Empty;
            }

            string remWorkStr = "NA";
            string remCostStr = "NA";
            // Totals are only computed for selections of up to 5000 tasks; larger selections show
            // the count with NA totals.
            if (numberOfSelectedTasks < 5001)
            {
                double sumRemWork = 0;
                decimal sumRemCost = 0.0m;

                goodSelection = true;
                try
                {              
                    var selectedTasks = _prjApp.Application.ActiveSelection.Tasks.ToArray();
                    // Summary tasks are left out, so a parent's totals are not added again on top
                    // of its children's.
                    var validTasks = selectedTasks.Where(t => t.Summary == false).ToList();

                    // Remaining work is stored in minutes; dividing by 60 gives hours, so 90
                    // minutes adds 1.5.
                    sumRemWork = validTasks.Sum(t => (double)(t.RemainingWork / 60));
                    sumRemCost = validTasks.Sum(t => (decimal)t.RemainingCost);
                }
                catch (Exception ex)
                {
                    // Any failure while totaling keeps both totals as NA rather than showing
                    // partial sums.
                    goodSelection = false;
                }

                if(goodSelection)
                {
                    // Math.Round uses banker's rounding, so a total of 2.5 hours shows as 2.
                    sumRemWork = Math.Round(sumRemWork);
                    remWorkStr = $"{sumRemWork} hrs";
                    // The "C" format uses the current culture's currency symbol and decimal
                    // places.
                    remCostStr = $"{sumRemCost.ToString("C")}";
                }
            }

            return "BRASATEC Analysis   |" + $"   Count: {numberOfSelectedTasks}" + $"       Sum of Remaining Work: {remWorkStr}" + $"       Sum of Remaining Cost: {remCostStr}";
        }

        private void _prjApp_WindowSelectionChange(MProject.Window Window, MProject.Selection sel, object selType)
        {
            if((int)selType != TaskSelectionType)
            {
                return;
            }

            if(TurnedOn)
            {
                _prjApp.StatusBar = GetStatusBarString();
            }
        }

        public void Dispose()
        {
            UnhookEvents();
            _prjApp = null;
        }
    }
}
