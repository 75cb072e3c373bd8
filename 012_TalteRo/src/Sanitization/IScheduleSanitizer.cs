/*
 * Contract for a disposable tool that sanitizes a schedule using settable ISanitizerSettings.
 */
using System;

namespace TalteRo.Sanitization
{
    public interface IScheduleSanitizer : IDisposable
    {
        ISanitizerSettings SanitizerSettings { get; set; }

        ScheduleSanitizationResult SanitizeSchedule();
    }
}
