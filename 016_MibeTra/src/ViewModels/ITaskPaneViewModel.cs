/*
 * Disposable task-pane view model contract with an Initialize call and a close-request event.
 */
using System;

namespace MibeTra.ViewModels
{
	public interface ITaskPaneViewModel : IDisposable
	{
		event EventHandler CloseRequested;

		void Initialize();
	}
}
