/*
 * Declares a disposable task pane contract: Initialize takes its name, title, settings and
 * horizontal, vertical and floating view types, alongside the matching properties, IsInitialized
 * and ToggleVisibility.
 */
using System;
using TalteRo.Settings;
using MibeTra.WinFormHosts;

namespace ElvaZa.CS.Utilities
{
	public interface ISSITaskPane : IDisposable
	{
		BRASATECTaskPaneType Name { get; }
		ITaskPaneWinFormHost HostControl { get; set; }
		Type HorizontalViewType { get; set; }
		Type VerticalViewType { get; set; }
		Type FloatingViewType { get; set; }

		bool IsInitialized { get; }

		void Initialize(BRASATECTaskPaneType Name, string TaskPaneTitle, ITaskPaneSettings Settings, 
						Type HViewType, Type VViewType, Type FViewType);

		void ToggleVisibility();
	}
}
