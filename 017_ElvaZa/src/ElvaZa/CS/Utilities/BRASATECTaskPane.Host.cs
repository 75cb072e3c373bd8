/*
 * A partial of BRASATECTaskPane that builds the pane and tears it down. Initialize records the
 * view types and settings, wraps a TaskPaneWinFormHost in an Office CustomTaskPane, and applies
 * sizes, dock position and the WPF view. Only then does it attach the pane and MS Project window
 * handlers. Dispose detaches the window handler, disposes the WPF view and the pane, and clears
 * IsInitialized.
 */
using System;
using System.Windows.Forms;
using Microsoft.Office.Tools;
using TalteRo.Settings;
using MibeTra.WinFormHosts.InApp;

namespace ElvaZa.CS.Utilities
{
    public partial class BRASATECTaskPane
    {
        public CustomTaskPane TaskPane { get; private set; }

        /// <summary>
        /// Builds the pane in the add-in's task pane collection: sizes for each dock position, the saved
        /// startup position and the view for it; the pane's events are joined afterwards.
        /// </summary>
        public void Initialize(BRASATECTaskPaneType Name, string TaskPaneTitle, ITaskPaneSettings Settings,
                               Type HViewType, Type VViewType, Type FViewType)
        {
            this.Name = Name;
            _settings = Settings;
            HorizontalViewType = HViewType;
            VerticalViewType = VViewType;
            FloatingViewType = FViewType;
            // Multiple views exist when the horizontal type differs from either of the other two.
            // For example, H=A, V=A, F=B gives true, while all three equal to A gives false.
            HasMultipleViews = HViewType != VViewType || HViewType != FViewType;

            HostControl = new TaskPaneWinFormHost();
            // The host is added to the add-in's CustomTaskPanes under the given title. The cast
            // holds because TaskPaneWinFormHost derives from UserControl.
            TaskPane = Globals.ThisAddIn.CustomTaskPanes.Add((UserControl)HostControl, TaskPaneTitle);
            // These steps run before VisibleChanged and DockPositionChanged are attached, so
            // setting the startup position does not run those handlers.
            SetInitialDockPositionSizes();
            SetStartupDockPosition();
            SetWPFControlInHost();

            TaskPane.VisibleChanged += Pane_VisibleChanged;
            TaskPane.DockPositionChanged += Pane_DockPositionChanged;
            // The application event source is kept so that Dispose detaches the handler from the
            // same object.
            _prjEvents = Globals.ThisAddIn.Application;
            _prjEvents.WindowActivate += MSP_WindowActivated;
            IsInitialized = true;
        }

        public void Dispose()
        {
            // Each step checks for null, so targets that were never set are skipped.
            if (_prjEvents != null)
            {
                _prjEvents.WindowActivate -= MSP_WindowActivated;
            }

            // The WPF data context and view are released before the Office pane itself is
            // disposed.
            HostControl?.DisposeWPFView();
            TaskPane?.Dispose();
            IsInitialized = false;
        }
    }
}
