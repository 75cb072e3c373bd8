/*
 * The add-in's entry point. Startup starts WPF and loads resource dictionaries where WPF is
 * present, runs the bootstrapper, resolves ElvaZaApplication, runs the first-open steps against
 * the active window and logs. Shutdown disposes that application object and shuts WPF down.
 * InternalStartup attaches both handlers and is called from FinishInitialization in the designer
 * part.
 */
using System;
using System.IO;
using System.Media;
using Microsoft.Office.Core;
using Prism.Ioc;
using CyraVik.Common;
using CyraVik.Common.Application;
using MSProjectUtilities;
using TalteRo;
using ElvaZa.CS.Ribbon;
using ElvaZa.Startup;

namespace ElvaZa
{
    public partial class ThisAddIn
    {
        public ElvaZaBootstrapper Boostrapper { get; private set; }

        /// <summary>
        /// This reads through Boostrapper, which is assigned only in ThisAddIn_Startup.
        /// </summary>
        public IAldeTix BRASATECApp => Boostrapper.BRASATECApp;

        public ElvaZaApplication ElvaZa { get; private set; }

        private void ThisAddIn_Startup(object sender, System.EventArgs e)
        {
            // The WPF application comes first, then the bootstrapper, which sets BRASATECApp.
            BRASATECBoostrapper.RunWhereWPFIsPresent(() =>
            {
                BRASATECBoostrapper.StartupBRASATEC_WPFApplication();
                BRASATECBoostrapper.LoadResourceDictionaries();
            });
            Boostrapper = new ElvaZaBootstrapper();
            Boostrapper.Run();
            // The application object is resolved after Run, once every module's registrations are
            // in the container.
            ElvaZa = Boostrapper.Container.Resolve<ElvaZaApplication>();
            // As PowerPoint's add-in does: welcome form when no key, update check when due.
            BRASATECBoostrapper.RunWhereWPFIsPresent(() => Boostrapper.PerformFirstTimeOpeningOperations(Application.ActiveWindow.Handle()));
            // The log goes through BRASATECApp, which OnInitialized set during Run.
            BRASATECApp.Logger.Log("Add-in startup complete.");
        }

        private void ThisAddIn_Shutdown(object sender, System.EventArgs e)
        {
            // The null-conditional calls let Shutdown proceed even if Startup ended before
            // assigning ElvaZa or Boostrapper.
            ElvaZa?.Dispose();
            BRASATECBoostrapper.RunWhereWPFIsPresent(() => Boostrapper?.ShutdownBRASATEC_WPFApplication());
        }

        /// <summary>
        /// Plays a sound from the Sounds folder of the install directory; a missing file throws.
        /// </summary>
        public void PlaySound(string soundName)
        {
            // For example, "Alert" resolves to InstallDirectory\Sounds\Alert.wav. Load reads that
            // file before Play is called.
            using (var player = new SoundPlayer(Path.Combine(BRASATECApp.InstallDirectory, "Sounds", soundName + ".wav")))
            {
                player.Load();
                player.Play();
            }
        }

        protected override IRibbonExtensibility CreateRibbonExtensibilityObject()
        {
            // A new SSIAnalysisToolsRibbon is returned on each call.
            return new SSIAnalysisToolsRibbon();
        }

        #region VSTO generated code

        private void InternalStartup()
        {
            // FinishInitialization calls this before OnStartup, so both handlers are in place
            // before Startup is raised.
            this.Startup += new System.EventHandler(ThisAddIn_Startup);
            this.Shutdown += new System.EventHandler(ThisAddIn_Shutdown);
        }

        #endregion
    }
}
