/*
 * Holds the application-wide objects: the status bar and ribbon settings passed in, a settings
 * object built from the passed app, a change recorder assigned later, and two sets of tools, one
 * of tools used and one of tools currently open. Tools enter and leave those sets only through the
 * helper methods. Dispose releases the status bar, settings and recorder, then empties both sets.
 */
using Prism.Mvvm;
using System;
using System.Collections.Generic;
using System.Windows;
using TalteRo.StatusBar;
using CyraVik.Common;
using TalteRo.Settings;
using TalteRo.ChangeTracking;

namespace TalteRo
{
    public class ElvaZaApplication : BindableBase, IDisposable
    {
        public ISSIStatusBar StatusBar { get; private set; }

        public ShowAllSettings ShowAllSettings { get; private set; }

        public HashSet<BRASATEC_VSTO_Tool> VSTOToolsUsed { get; set; }

        public HashSet<BRASATEC_VSTO_Tool> VSTOToolsOpen { get; private set; }

        public ElvaZaRibbonSettings RibbonSettings { get; private set; }

        public ISSIChangeRecorder ChangeRecorder { get; set; }        

        public ElvaZaApplication(IAldeTix brasatecApp, 
                                               ISSIStatusBar statusBar,
                                               ElvaZaRibbonSettings ribbonSettings) : base()
        {
            this.StatusBar = statusBar;
            RibbonSettings = ribbonSettings;
            // Built from the passed app because it reads and writes its values under that app's
            // base registry path, so constructing this object already touches the registry.
            ShowAllSettings = new ShowAllSettings(brasatecApp);
            this.VSTOToolsUsed = new HashSet<BRASATEC_VSTO_Tool>();
            this.VSTOToolsOpen = new HashSet<BRASATEC_VSTO_Tool>();
        }

        public void AddToolUsed(BRASATEC_VSTO_Tool tool)
        {
            // A HashSet holds each tool at most once, so adding a tool that is already present
            // leaves the set unchanged.
            if (!this.VSTOToolsUsed.Contains(tool))
            {
                this.VSTOToolsUsed.Add(tool);
            }
        }

        public void AddToToolsOpen(BRASATEC_VSTO_Tool tool)
        {
            if (!this.VSTOToolsOpen.Contains(tool))
            {
                this.VSTOToolsOpen.Add(tool);
            }
        }

        public void RemoveFromToolsOpen(BRASATEC_VSTO_Tool tool)
        {
            if (this.VSTOToolsOpen.Contains(tool))
            {
                this.VSTOToolsOpen.Remove(tool);
            }
        }

        public void Dispose()
        {
            ((IDisposable)this.StatusBar)?.Dispose();
            ShowAllSettings?.Dispose();
            // ChangeRecorder is not set by the constructor and may still be null here, which the
            // null-conditional call allows.
            ChangeRecorder?.Dispose();
            this.VSTOToolsUsed.Clear();
            this.VSTOToolsOpen.Clear();
        }
    }
}
