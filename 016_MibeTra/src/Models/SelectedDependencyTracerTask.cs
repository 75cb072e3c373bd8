/*
 * Wraps one Microsoft Project task as a bindable row for the dependency tracer and writes edits
 * back to that task. The constructor copies the task's fields into properties before attaching its
 * own PropertyChanged handler, so only later edits set the adjusted flags. The handler records
 * which fields changed and fills in the time of day on a date-only constraint date. AdjustTask
 * then writes the changed values to the task, skipping a summary task or one already released by
 * Dispose. Failed writes of duration, constraint date or percent complete are caught and ignored.
 */
using Exception = System.Exception;
using System;
using Prism.Commands;
using Prism.Mvvm;
using Microsoft.Office.Interop.MSProject;
using Task = Microsoft.Office.Interop.MSProject.Task;
using MSProjectUtilities;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using System.Threading.Tasks;
using System.ComponentModel;
using Prism.Events;

namespace MibeTra.Models
{
    /// <summary>
    /// Strike marks an inactive task, and Task is the live interop object that AdjustTask writes
    /// to.
    /// </summary>
    public class SelectedDependencyTracerTask : SelectedTaskPaneTaskBase, IDisposable, IStrikeable
    {


        private MSPConstraintType _constraintType;
        
        public MSPConstraintType ConstraintType
        {
            get
            {
                return _constraintType;
            }
            set
            {
                SetProperty(ref _constraintType, value);
            }
        }

        private string _constraintDate;
        public string ConstraintDate
        {
            get
            {
                return _constraintDate;
            }
            set
            {
                SetProperty(ref _constraintDate, value);
            }
        }

        private string _id;
        public string ID
        {
            get
            {
                return _id;
            }
            set
            {
                SetProperty(ref _id, value);
            }
        }

        private MSPTaskType _type;
        public MSPTaskType Type
        {
            get
            {
                return _type;
            }
            set
            {
                SetProperty(ref _type, value);
            }
        }

        /// <summary>
        /// The five additional field values are neither filled from the task nor written back by
        /// any code in this class.
        /// </summary>
        private string _additionalField1Value;
        public string AdditionalField1Value
        {
            get
            {
                return _additionalField1Value;
            }
            set
            {
                SetProperty(ref _additionalField1Value, value);
            }
        }

        private string _additionalField2Value;
        public string AdditionalField2Value
        {
            get
            {
                return _additionalField2Value;
            }
            set
            {
                SetProperty(ref _additionalField2Value, value);
            }
        }

        private string _additionalField3Value;
        public string AdditionalField3Value
        {
            get
            {
                return _additionalField3Value;
            }
            set
            {
                SetProperty(ref _additionalField3Value, value);
            }
        }

        private string _additionalField4Value;
        public string AdditionalField4Value
        {
            get
            {
                return _additionalField4Value;
            }
            set
            {
                SetProperty(ref _additionalField4Value, value);
            }
        }

        private string _additionalField5Value;
        public string AdditionalField5Value
        {
            get
            {
                return _additionalField5Value;
            }
            set
            {
                SetProperty(ref _additionalField5Value, value);
            }
        }

        /// <summary>
        /// Reads numbers from the task's typed properties and display text through GetField, so
        /// each value is held in both a numeric and a formatted form.
        /// </summary>
        public SelectedDependencyTracerTask(Task t)
        {
            Task = t;
            Strike = !t.IsActive();
            ID = t.ID.ToString();
            UniqueID = t.UniqueID.ToString();
            Name = t.Name;
            // The interop constraint value goes through int into the local enum, and AdjustTask
            // compares the two the same way.
            ConstraintType = (MSPConstraintType)(int)t.ConstraintType;
            ConstraintDate = t.GetField(PjField.pjTaskConstraintDate);
            // These flags are already false by default, and the handler is attached only after all
            // the assignments above, so copying the task's values never marks a field as edited.
            constraintDateAdjusted = false;
            constraintTypeAdjusted = false;
            Type = (MSPTaskType)t.Type;
            DurationMinutes = t.Duration;
            DurationString = t.GetField(PjField.pjTaskDuration);
            durationAdjusted = false;
            PercentComplete = t.GetField(PjField.pjTaskPercentComplete);
            PercentCompleteNum = t.PercentComplete;
            // From here on, each property change reaches the handler, which records user edits for
            // AdjustTask.
            PropertyChanged += SelectedDependencyTracerTask_PropertyChanged;
        }

        /// <summary>
        /// Set by the PropertyChanged handler and read by AdjustTask, so only fields the user
        /// changed are written back to the task.
        /// </summary>
        private bool constraintDateAdjusted;
        private bool constraintTypeAdjusted;
        private bool durationAdjusted;

        /// <summary>
        /// Compares the changed property's name with fixed strings, so renaming ConstraintType,
        /// ConstraintDate or DurationString would silently stop their edits from being written
        /// back.
        /// </summary>
        private void SelectedDependencyTracerTask_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "ConstraintType")
                constraintTypeAdjusted = true;
            if(e.PropertyName == "ConstraintDate")
            {
                constraintDateAdjusted = true;
                DateTime selectedConstraintDate;
                // A date that parses with hour 0 is treated as having no time. The handler
                // detaches itself before reassigning ConstraintDate and reattaches afterwards, so
                // the reassignment does not re-enter this branch.
                if(DateTime.TryParse(ConstraintDate,out selectedConstraintDate) && selectedConstraintDate.Hour == 0)
                {
                    //The constraint date doesn't have a start time.  We need to apply 
                    //the default time.
                    PropertyChanged -= SelectedDependencyTracerTask_PropertyChanged;
                    DateTime projectStart = DateTime.Parse(Task.ProjectObject().DefaultStartTime.ToString());
                    // Only the hour is carried over: with a default start of 08:00, a parsed 00:00
                    // gets 8 hours added and becomes 08:00, and the minutes of the default start
                    // are not applied.
                    int hoursToAdd = projectStart.Hour - selectedConstraintDate.Hour;
                    selectedConstraintDate = selectedConstraintDate.AddHours(hoursToAdd);
                    // Reformats with the date format string returned by GetDateFormatString, so
                    // the stored text matches what the task's constraint date field is compared
                    // against in SetConstraintDate.
                    ConstraintDate = selectedConstraintDate.ToString(Task.GetApplication().GetDateFormatString());
                    PropertyChanged += SelectedDependencyTracerTask_PropertyChanged;
                }
            }
            if (e.PropertyName == "DurationString")
                durationAdjusted = true;
        }

        /// <summary>
        /// Has no effect once Dispose has cleared Task, and skips summary tasks entirely.
        /// </summary>
        public void AdjustTask()
        {
            if (Task == null || Task.Summary)
                return;

            // The constraint type is written only if the user edited it and it still differs from
            // the task's value.
            if (constraintTypeAdjusted && (int)(PjConstraint)Task.ConstraintType != (int)ConstraintType)
            {
                Task.ConstraintType = (int)ConstraintType;
            }
            if (constraintDateAdjusted)
            {
                SetConstraintDate();
            }
            // Unlike the other fields, the task type has no adjusted flag and is written whenever
            // it differs from the task.
            if ((int)Task.Type != (int)Type)
            {
                Task.Type = (PjTaskFixedType)Type;
            }
            if (durationAdjusted)
            {
                SetDuration();
            }
            // Percent complete is compared numerically and written through SetField2 as text; any
            // failure here is ignored.
            try
            {
                if (Task.PercentComplete != PercentCompleteNum)
                {
                    Task.SetField2(PjField.pjTaskPercentComplete, PercentCompleteNum.ToString());
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Compares the task's duration text with DurationString and writes only when they differ;
        /// exceptions from parsing or writing are swallowed.
        /// </summary>
        private void SetDuration()
        {
            try
            {
                var durationField = Task.GetField(PjField.pjTaskDuration);
                if (durationField != DurationString)
                {
                    Task.SetField2(PjField.pjTaskDuration, DurationString);
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Writes ConstraintDate as text only when it differs from the task's current field text;
        /// any exception is swallowed.
        /// </summary>
        private void SetConstraintDate()
        {
            try
            {
                var constraintDate = ConstraintDate;
                var constraintDateField = Task.GetField(PjField.pjTaskConstraintDate);
                if (constraintDateField != constraintDate)
                {
                    Task.SetField2(PjField.pjTaskConstraintDate, constraintDate);
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Drops the reference to the interop task, so AdjustTask returns early after this call.
        /// </summary>
        public void Dispose()
        {
            Task = null;
        }
    }
}
