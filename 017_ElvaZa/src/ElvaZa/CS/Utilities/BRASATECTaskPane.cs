/*
 * Manages one Office custom task pane per tool, hosting WPF views whose type depends on where the
 * pane is docked. The static GetBRASATECTaskPane picks a title, a settings object from the Prism
 * container and three view types for the requested tool, resolves the keyed pane instance and
 * initializes it the first time. After that, dock changes record the new position in the settings
 * and rebuild the hosted view only when the orientation calls for a different view type.
 * Visibility changes and window activation tear down or rebuild the WPF data context, so a hidden
 * pane holds no live context.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.MSProject;
using TalteRo;
using TalteRo.ScheduleHealth.DCMA;
using TalteRo.Statusing.Watchlist;
using ElvaZa.IPMDAR;
using MibeTra.WinFormHosts;
using Prism;
using Prism.Ioc;
using ElvaZa.Startup;
using MibeTra.Views;
using MibeTra.Views.Casper;
using TalteRo.ChangeTracking;
using TalteRo.DependencyAnalysis;
using System.Diagnostics;
using Process = System.Diagnostics.Process;
using MibeTra.WinFormHosts.InApp;
using TalteRo.Settings;
using ElvaZa.CS.Utilities;
using TalteRo.Subtasks;
using MibeTra.Views.Subtasks;

namespace ElvaZa.CS.Utilities
{
    public partial class BRASATECTaskPane : ISSITaskPane, IDisposable
    {
        /// <summary>
        /// Shared settings object: Pane_DockPositionChanged writes StartupDockPosition on every
        /// dock change and SetStartupDockPosition reads it back, so both must see the same
        /// instance.
        /// </summary>
        private ITaskPaneSettings _settings;

        private _EProjectApp2_Event _prjEvents;

        /// <summary>
        /// Tool identity; it selects the size table in SetInitialDockPositionSizes and the value
        /// returned by GetVSTOTool.
        /// </summary>
        public BRASATECTaskPaneType Name { get;  private set; }

        public ITaskPaneWinFormHost HostControl { get ; set ; }

        /// <summary>
        /// View used when the pane is docked top or bottom; SetWPFControlInHost instantiates it
        /// with Activator, so it needs a public parameterless constructor.
        /// </summary>
        public  Type HorizontalViewType { get ; set ;}

        /// <summary>
        /// View used when docked left or right; several tools give the same type here as for the
        /// other orientations.
        /// </summary>
        public Type VerticalViewType { get; set; }

        public Type FloatingViewType { get; set; }

        /// <summary>
        /// Starts false in the constructor; GetBRASATECTaskPane calls Initialize only while this is
        /// false, and ToggleVisibility does nothing until it is true.
        /// </summary>
        public bool IsInitialized { get ; private set; }

        public bool HasMultipleViews { get; private set; }

        /// <summary>
        /// Type of the view now in the host, set only by SetWPFControlInHost;
        /// Pane_DockPositionChanged compares against it to avoid rebuilding a view of the same
        /// type.
        /// </summary>
        public Type CurrentViewType { get; set; }

        public BRASATECTaskPane()
        {
            IsInitialized = false;          
        }

        /// <summary>
        /// Rebuilds the data context only when the pane is showing and its context was disposed,
        /// for example after it was hidden and shown while no project was active. The
        /// non-short-circuit &amp; evaluates both sides, so HostControl must be set even when the
        /// pane is hidden.
        /// </summary>
        private void MSP_WindowActivated(Window activatedWindow)
        {
            if (TaskPane.Visible & HostControl.IsWPFDataContexDisposed)
            {
                HostControl.InitializeWPFDataContex();
            }
        }

        /// <summary>
        /// Presets a size for each dock position by docking there and then assigning the relevant
        /// dimension: floating gets height and width, top and bottom get a height, left and right
        /// get a width. The final DockPosition assignment in each case is where the pane is left,
        /// and any tool not listed keeps its current size and position.
        /// </summary>
        private void SetInitialDockPositionSizes()
        {
            switch (Name)
            {
                // Example: DependencyTracer floats at 500 high by 750 wide, gets width 500 on the
                // right and left, height 350 on top, and ends docked at the bottom with height
                // 350.
                case BRASATECTaskPaneType.DependencyTracer:
                case BRASATECTaskPaneType.SubtasksTool:
                    int horHeight = 500;
                    int horWidth = 750;
                    int verWidth = 350;
                    int floatVertWidth = 500;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating;
                    TaskPane.Height = horHeight;
                    TaskPane.Width = horWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
                    TaskPane.Width = floatVertWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft;
                    TaskPane.Width = floatVertWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionTop;
                    TaskPane.Height = verWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionBottom;
                    TaskPane.Height = verWidth;
                    break;
                case BRASATECTaskPaneType.Toolbox:
                    // These locals were declared in the first case; C# switch sections share one
                    // scope, so they are reassigned here rather than redeclared. Toolbox ends
                    // docked left at width 210.
                    horHeight = 355;
                    horWidth = 335;
                    verWidth = 200;
                    floatVertWidth = 210;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating;
                    TaskPane.Height = horHeight;
                    TaskPane.Width = horWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionTop;
                    TaskPane.Height = verWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionBottom;
                    TaskPane.Height = verWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
                    TaskPane.Width = floatVertWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft;
                    TaskPane.Width = floatVertWidth;
                    break;
                case BRASATECTaskPaneType.FourteenPointAssessment:
                case BRASATECTaskPaneType.CasperAI:
                    // verWidth is not set here because horizontal docking is forbidden for these
                    // tools, so only floating and side sizes are applied; the pane ends docked
                    // left at width 550.
                    horHeight = 800;
                    horWidth = 600;
                    floatVertWidth = 550;
                    // The restriction is set before any docking, so the top and bottom positions
                    // cannot be entered in the steps that follow.
                    TaskPane.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoHorizontal;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating;
                    TaskPane.Height = horHeight;
                    TaskPane.Width = horWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
                    TaskPane.Width = floatVertWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft;
                    TaskPane.Width = floatVertWidth;
                    break;
                case BRASATECTaskPaneType.WatchList:
                    // Same sequence as Toolbox, with larger sizes; it ends docked left at width
                    // 400.
                    horHeight = 600;
                    horWidth = 600;
                    verWidth = 300;
                    floatVertWidth = 400;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating;
                    TaskPane.Height = horHeight;
                    TaskPane.Width = horWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionTop;
                    TaskPane.Height = verWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionBottom;
                    TaskPane.Height = verWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
                    TaskPane.Width = floatVertWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft;
                    TaskPane.Width = floatVertWidth;
                    break;
                case BRASATECTaskPaneType.ChangeImporter:
                    // Same pattern as the 14 Point case: no horizontal docking, and all three
                    // sizes are 600, so it ends docked left at width 600.
                    horHeight = 600;
                    horWidth = 600;
                    floatVertWidth = 600;
                    TaskPane.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoHorizontal;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating;
                    TaskPane.Height = horHeight;
                    TaskPane.Width = horWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
                    TaskPane.Width = floatVertWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft;
                    TaskPane.Width = floatVertWidth;
                    break;
                case BRASATECTaskPaneType.ChangeRecorder:
                    // Same as ChangeImporter with every size at 400.
                    horHeight = 400;
                    horWidth = 400;
                    floatVertWidth = 400;
                    TaskPane.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoHorizontal;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating;
                    TaskPane.Height = horHeight;
                    TaskPane.Width = horWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
                    TaskPane.Width = floatVertWidth;
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft;
                    TaskPane.Width = floatVertWidth;
                    break;
            }
        }

        /// <summary>
        /// Applies the stored StartupDockPosition to the pane; a value outside the five handled
        /// members leaves the dock position unchanged.
        /// </summary>
        private void SetStartupDockPosition()
        {
            switch (_settings.StartupDockPosition)
            {
                case TaskPaneDockPosition.Bottom:
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionBottom;
                    break;
                case TaskPaneDockPosition.Top:
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionTop;
                    break;
                case TaskPaneDockPosition.Left:
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft;
                    break;
                case TaskPaneDockPosition.Right:
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;
                    break;
                case TaskPaneDockPosition.Floating:
                    TaskPane.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating;
                    break;
            }
        }

        /// <summary>
        /// With no active project the handler returns before touching the data context in either
        /// direction. Otherwise, hiding disposes the context and showing builds a fresh one, so
        /// every show starts from a new context.
        /// </summary>
        private void Pane_VisibleChanged(object sender, System.EventArgs e)
        {
            if (Globals.ThisAddIn.Application.ActiveProject == null)
            {
                return;
            }

            if (!TaskPane.Visible)
            {
                HostControl.DisposeWPFDataContex();
                return;
            }

            HostControl.InitializeWPFDataContex();
        }

        /// <summary>
        /// Records the new position in the settings and chooses the view type for it. Example:
        /// moving a Watchlist pane from left to right keeps BRASATECWatchlistVertical, so nothing
        /// is rebuilt, while moving it to the bottom switches to BRASATECWatchlistHorizontal and
        /// triggers the rebuild below. For tools whose three types are equal, docking never
        /// rebuilds.
        /// </summary>
        private void Pane_DockPositionChanged(object sender, System.EventArgs e)
        {
            Type viewType = null;
            switch (TaskPane.DockPosition)
            {
                case MsoCTPDockPosition.msoCTPDockPositionBottom:
                    _settings.StartupDockPosition = TaskPaneDockPosition.Bottom;
                    viewType = HorizontalViewType;
                    break;
                case MsoCTPDockPosition.msoCTPDockPositionTop:

                    _settings.StartupDockPosition = TaskPaneDockPosition.Top;
                    viewType = HorizontalViewType;
                    break;
                case MsoCTPDockPosition.msoCTPDockPositionLeft:
                    _settings.StartupDockPosition = TaskPaneDockPosition.Left;
                    viewType = VerticalViewType;
                    break;
                case MsoCTPDockPosition.msoCTPDockPositionRight:
                    _settings.StartupDockPosition = TaskPaneDockPosition.Right;
                    viewType = VerticalViewType;
                    break;
                case MsoCTPDockPosition.msoCTPDockPositionFloating:
                    _settings.StartupDockPosition = TaskPaneDockPosition.Floating;
                    viewType = FloatingViewType;
                    break;
            }

            // The old context is disposed before the view is replaced and a new one is created
            // after, so the context is always built against the view now in the host.
            if (CurrentViewType != viewType)
            {
                HostControl.DisposeWPFDataContex();
                SetWPFControlInHost();
                HostControl.InitializeWPFDataContex();
            }
        }

        /// <summary>
        /// Creates a new instance of the view type for the current dock position and places it in
        /// the host. The as cast gives null when the type does not implement ITaskPaneView, so
        /// SetWPFView receives null in that case. CurrentViewType is updated to match, and dock
        /// positions outside the three groups change nothing.
        /// </summary>
        private void SetWPFControlInHost()
        {
            switch (TaskPane.DockPosition)
            {
                case MsoCTPDockPosition.msoCTPDockPositionTop:
                case MsoCTPDockPosition.msoCTPDockPositionBottom:
                    HostControl.SetWPFView(Activator.CreateInstance(HorizontalViewType) as ITaskPaneView);
                    CurrentViewType = HorizontalViewType;
                    break;
                case MsoCTPDockPosition.msoCTPDockPositionLeft:
                case MsoCTPDockPosition.msoCTPDockPositionRight:
                    HostControl.SetWPFView(Activator.CreateInstance(VerticalViewType) as ITaskPaneView);
                    CurrentViewType = VerticalViewType;
                    break;
                case MsoCTPDockPosition.msoCTPDockPositionFloating:
                    HostControl.SetWPFView(Activator.CreateInstance(FloatingViewType) as ITaskPaneView);
                    CurrentViewType = FloatingViewType;
                    break;
            }
        }

        /// <summary>
        /// Flips the pane's visibility once the pane has been initialized; before that the call is
        /// ignored.
        /// </summary>
        public void ToggleVisibility()
        {
            if (IsInitialized)
            {
                if (TaskPane.Visible)
                {
                    TaskPane.Visible = false;
                }
                else
                {
                    TaskPane.Visible = true;
                }
            }
        }

        /// <summary>
        /// Maps the pane's tool onto the matching BRASATEC_VSTO_Tool; Toolbox, SubtasksTool and any
        /// other member not listed map to UnKnown.
        /// </summary>
        private BRASATEC_VSTO_Tool GetVSTOTool()
        {

            switch (this.Name)
            {
                case BRASATECTaskPaneType.DependencyTracer:
                    return BRASATEC_VSTO_Tool.DependencyTracer;
                case BRASATECTaskPaneType.WatchList:
                    return BRASATEC_VSTO_Tool.Watchlist;
                case BRASATECTaskPaneType.FourteenPointAssessment:
                    return BRASATEC_VSTO_Tool.FourteenPointAssessment;
                case BRASATECTaskPaneType.ChangeRecorder:
                    return BRASATEC_VSTO_Tool.ChangeRecorder;
                case BRASATECTaskPaneType.ChangeImporter:
                    return BRASATEC_VSTO_Tool.ChangeImporter;
                case BRASATECTaskPaneType.CasperAI:
                    return BRASATEC_VSTO_Tool.CasperAI;
                default:
                    return BRASATEC_VSTO_Tool.UnKnown;
            };
        }

        /// <summary>
        /// Factory for a tool's pane. The switch sets the title, resolves the tool's settings from
        /// the Prism container and picks the horizontal, vertical and floating view types. It then
        /// resolves the pane registered under the enum name and initializes it if needed. A type
        /// with no case, such as Toolbox, leaves all three view types null, so the method returns
        /// null.
        /// </summary>
        public static ISSITaskPane GetBRASATECTaskPane(BRASATECTaskPaneType type)
        {
            ISSITaskPane taskPane = null;
            var title = string.Empty;
            ITaskPaneSettings currentSetting = null;
            Type horizontalViewType = null;
            Type verticalViewType = null;
            Type floatingViewType = null;

            switch (type)
            {
                case BRASATECTaskPaneType.DependencyTracer:
                    title = "BRASATEC Dependency Tracer";
                    currentSetting = ((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container
                        .Resolve<IDependencyTracerSettings>();
                    horizontalViewType = typeof(DependencyTracerHorizontal);
                    verticalViewType = typeof(DependencyTracerVertical);
                    floatingViewType = typeof(DependencyTracerVertical);
                    break;
                case BRASATECTaskPaneType.FourteenPointAssessment:
                    title = "BRASATEC 14 Point Assessment";
                    currentSetting = ((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container
                        .Resolve<IFourteenPointSettings>();
                    horizontalViewType = typeof(BRASATEC14PointAssessment);
                    verticalViewType = typeof(BRASATEC14PointAssessment);
                    floatingViewType = typeof(BRASATEC14PointAssessment);
                    break;
                case BRASATECTaskPaneType.WatchList:
                    title = "BRASATEC Watchlist";
                    currentSetting = ((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container
                        .Resolve<IWatchlistTool>().Settings;
                    horizontalViewType = typeof(BRASATECWatchlistHorizontal);
                    verticalViewType = typeof(BRASATECWatchlistVertical);
                    floatingViewType = typeof(BRASATECWatchlistVertical);
                    break;
                case BRASATECTaskPaneType.ChangeImporter:
                    // The resolved importer is cast to its generic change-tracking interface to
                    // reach its Settings, so the registered implementation must also implement
                    // ISSIChangeTrackingTool<ChangeImporterSettings>, or the cast throws.
                    title = "BRASATEC Change Importer";
                    currentSetting = ((ISSIChangeTrackingTool<ChangeImporterSettings>)((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container
                        .Resolve<ISSIChangeImporter>()).Settings;
                    horizontalViewType = typeof(BRASATECChangeImporter);
                    verticalViewType = typeof(BRASATECChangeImporter);
                    floatingViewType = typeof(BRASATECChangeImporter);
                    break;
                case BRASATECTaskPaneType.ChangeRecorder:
                    title = "BRASATEC Change Recorder";
                    currentSetting = ((ISSIChangeTrackingTool<ChangeRecorderSettings>)((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container
                        .Resolve<ISSIChangeRecorder>()).Settings;
                    horizontalViewType = typeof(ChangeRecorderSummary);
                    verticalViewType = typeof(ChangeRecorderSummary);
                    floatingViewType = typeof(ChangeRecorderSummary);
                    break;
                case BRASATECTaskPaneType.CasperAI:
                    title = "Casper AI";
                    // CasperAI resolves IFourteenPointSettings, the same settings interface as the
                    // 14 Point Assessment, so its dock position is recorded through that interface
                    // as well.
                    currentSetting = ((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container
                        .Resolve<IFourteenPointSettings>();
                    horizontalViewType = typeof(BRASATECCasperAI); 
                    verticalViewType = typeof(BRASATECCasperAI);
                    floatingViewType = typeof(BRASATECCasperAI);
                    break;
                case BRASATECTaskPaneType.SubtasksTool:
                    title = "BRASATEC Subtasks Tool";
                    currentSetting = ((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container
                        .Resolve<ISubtasksToolSettings>();
                    horizontalViewType = typeof(SubtasksToolHorizontal);
                    verticalViewType = typeof(SubtasksToolHorizontal);
                    floatingViewType = typeof(SubtasksToolHorizontal);
                    break;
            }

            // Every case above sets all three types, so this check only fails for a type the
            // switch does not handle.
            if (horizontalViewType != null && verticalViewType != null && floatingViewType != null)
            {
                // The container key is the enum member name, so renaming a BRASATECTaskPaneType
                // member also changes the registration it looks up.
                taskPane = ((PrismBootstrapperBase)Globals.ThisAddIn.Boostrapper).Container.Resolve<ISSITaskPane>(type.ToString());

                // Initialize runs only when the resolved pane reports it is not yet initialized,
                // so a pane that is already set up keeps its original title, settings and view
                // types on later calls.
                if (!taskPane.IsInitialized)
                {
                    taskPane.Initialize(type, title, currentSetting, horizontalViewType, verticalViewType, floatingViewType);
                }
            }

            return taskPane;
        }
    }
}
