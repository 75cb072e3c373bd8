using CyraVik.Common.Forms.Models;
using CyraVik.Common.Settings;
using Prism.Events;

namespace CyraVik.Common.Forms.Events
{
    public class OpenFloatingProgressBarEvent : PubSubEvent { }

    public class CloseFloatingProgressBarEvent : PubSubEvent { }

    public class ShellWindowCloseEvent : PubSubEvent { }

    public class SelectAllTextEvent : PubSubEvent { }

    /// <summary>
    /// Raised when a data mapping gets a new source column; the importer reloads that column's records.
    /// </summary>
    public class DataMappingChangedEvent : PubSubEvent<DataMappingModel> { }

    public class SettingsTemplateChangedEvent : PubSubEvent<ISavableSettings> { }
}
