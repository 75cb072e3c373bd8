/*
 * Holds dependency tracer settings on top of ITaskPaneSettings: five extra PjField columns and six
 * switches for which task details to show. SetProject takes the project the settings apply to and
 * SaveSettings stores them, and each of the two events is named for one of those steps.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Events;
using Prism.Services.Dialogs;
using TalteRo.Settings;
using CyraVik.Common.Events;
using System;

namespace TalteRo.DependencyAnalysis
{
    public interface IDependencyTracerSettings : ITaskPaneSettings, IHasEvents
    {
        event EventHandler AfterSettingsSaved;
        event EventHandler AfterProjectChanged;

        PjField AdditionalField1 { get; set; }
        PjField AdditionalField2 { get; set; }
        PjField AdditionalField3 { get; set; }
        PjField AdditionalField4 { get; set; }
        PjField AdditionalField5 { get; set; }

        bool ShowRelationshipType { get; set; }
        bool ShowLag { get; set; }
        bool ShowDrivingSlack { get; set; }
        bool ShowUniqueID { get; set; }
        bool ShowID { get; set; }
        bool ShowName { get; set; }

        void SetProject(Project prj);

        void SaveSettings();

    }
}
