/*
 * Declares the recorder, which starts and stops tracking and keeps changes for every project and
 * for the current one. It raises one event named for recording a change and another named for
 * switching the current project's changes, and it is disposable.
 */
using MSProjectUtilities;
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using TalteRo.ChangeTracking.Tasks;

namespace TalteRo.ChangeTracking
{
    public interface ISSIChangeRecorder : ISSIChangeTrackingTool<ChangeRecorderSettings>, IDisposable
    {
        event EventHandler AfterChangeRecorded;
        event EventHandler AfterCurrentProjectChangesChanged;

        List<RecordedChanges> AllProjectChanges { get; set; }

        bool CurrentlyRecordingChanges { get; }

        RecordedChanges CurrentProjectChanges { get; set; }

        void AskToDownloadTrackedChanges(bool showProgressBar);
        void DisplayChangeTrackingMessage();
        void StartTrackingChanges();
        void StopTrackingChanges();
        void CheckPaste();
        void CheckCopy();
    }
}
