/*
 * Base for tools holding a settings object derived from ChangeTrackingSettings.
 */
using System;

namespace TalteRo.ChangeTracking
{
    public interface ISSIChangeTrackingTool<T> : IDisposable
        where T : ChangeTrackingSettings
    {
        T Settings { get; set; }
    }
}
