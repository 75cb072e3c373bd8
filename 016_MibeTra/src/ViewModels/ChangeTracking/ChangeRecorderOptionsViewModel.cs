/*
 * Edits the change recorder's settings for the active Microsoft Project project. A PropertyChanged
 * handler on this view model writes three view-level switches, for tasks, dependencies and
 * assignments, into the matching record flags of Settings. The task switch also drives the other
 * two switches.
 */
using MSP = Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Events;
using CyraVik.Common;
using TalteRo.ChangeTracking;
using MibeTra.Events;
using System.Windows;
using System.Windows.Controls;
using MibeTra.Models;
using Prism.Services.Dialogs;
using System.ComponentModel;
using Prism.Mvvm;

namespace MibeTra.ViewModels.ChangeTracking
{
    public partial class ChangeRecorderOptionsViewModel : ChangeTrackingOptionsViewModelBase<ChangeRecorderSettings>
    {
        public bool RecordTaskChanges
        {
            get { return _recordTaskChanges; }
            set { SetProperty(ref _recordTaskChanges, value); }
        }
        public bool RecordDependencyChanges
        {
            get { return _recordDependencyChanges; }
            set { SetProperty(ref _recordDependencyChanges, value); }
        }
        public bool RecordAssignmentChanges
        {
            get { return _recordAssignmentChanges; }
            set { SetProperty(ref _recordAssignmentChanges, value); }
        }
        /// <summary>
        /// The three switches are set to true before the handler is attached, so these initial
        /// assignments do not overwrite the record flags Settings started with.
        /// </summary>
        public ChangeRecorderOptionsViewModel(IMSPHelper mspHelper, IEventAggregator eventAggregator, IAldeTix brasatecApp, FieldsToIgnorePageViewModel<MSPField> taskFieldsToIgnore, FieldsToIgnorePageViewModel<MSPAssignmentField> assignmentFieldsToIgnore)
            : base(mspHelper, eventAggregator, taskFieldsToIgnore, assignmentFieldsToIgnore)
        {
            Title = "Change Recorder Settings";
            Settings = new ChangeRecorderSettings(brasatecApp, _mspHelper.Application.ActiveProject);
            RecordTaskChanges = true;
            RecordDependencyChanges = true;
            RecordAssignmentChanges = true;
            PopulateIgnoredFields();
            PropertyChanged += ChangeRecorderOptionsViewModel_PropertyChanged;
        }

        private void PopulateIgnoredFields()
        {
            PopulateIgnoredFields(Settings.TaskFieldsToIgnore, TaskFieldsToIgnoreVM);
            PopulateIgnoredFields(Settings.AssignmentFieldsToIgnore, AssignmentFieldsToIgnoreVM);
        }

        /// <summary>
        /// The task switch cascades by assigning the other two switches, not their Settings flags,
        /// and each assignment that changes a value raises PropertyChanged again and re-enters this
        /// handler under the new name. For example, turning RecordTaskChanges from true to false
        /// clears the three task flags, and the nested calls then clear the three dependency flags
        /// and the three assignment flags. A switch that already holds the new value raises
        /// nothing, so its flags are left alone.
        /// </summary>
        private void ChangeRecorderOptionsViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if(e.PropertyName == nameof(RecordTaskChanges))
            {
                Settings.RecordDeletedTasks = RecordTaskChanges;
                Settings.RecordAddedTasks = RecordTaskChanges;
                Settings.RecordChangedTaskFields = RecordTaskChanges;
                RecordDependencyChanges = RecordTaskChanges;
                RecordAssignmentChanges = RecordTaskChanges;
            }
            if (e.PropertyName == nameof(RecordDependencyChanges))
            {
                Settings.RecordDeletedDependencies = RecordDependencyChanges;
                Settings.RecordAddedDependencies = RecordDependencyChanges;
                Settings.RecordChangedDependencies = RecordDependencyChanges;
            }
            if (e.PropertyName == nameof(RecordAssignmentChanges))
            {
                Settings.RecordDeletedAssignments = RecordAssignmentChanges;
                Settings.RecordAddedAssignments = RecordAssignmentChanges;
                Settings.RecordChangedAssignmentFields = RecordAssignmentChanges;
            }
        }

        /// <summary>
        /// Nothing beyond the base class is saved here, because the switches write straight into
        /// Settings as they change.
        /// </summary>
        protected override void SaveSpecificSettings()
        {
        }
        
    }
}
