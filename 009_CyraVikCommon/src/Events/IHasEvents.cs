using System;

namespace CyraVik.Common.Events
{
	// Define an interface for implementing in any class that is an event maker.

	/// <summary>
	/// Class will conform to hooking and unhooking events.
	/// </summary>
	public interface IHasEvents : IDisposable
	{
		/// <summary>
		/// True while the implementer's handlers are attached. HookupEvents and UnhookEvents switch
		/// this state.
		/// </summary>
		bool EventsHookedUp { get; }

		void UnhookEvents();

		void HookupEvents();
	}
}
