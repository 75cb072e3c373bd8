/*
 * Prism pub-sub events signalling that recorder or importer settings were saved, plus one event
 * carrying a state flag.
 */
using Prism.Events;

namespace TalteRo.ChangeTracking.Events
{
	public class ChangeRecordingSettingsSaved : PubSubEvent
	{
		public ChangeRecordingSettingsSaved() { }
	}
	public class ChangeImportingSettingsSaved : PubSubEvent
	{
		public ChangeImportingSettingsSaved() { }
	}
	public class PassChangeTrackingStateEvent : PubSubEvent<bool>
	{
		public PassChangeTrackingStateEvent() { }
	}
}
