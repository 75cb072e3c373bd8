/*
 * Builds one row of an Excel report made with EPPlus, comparing a task's saved values with its
 * current values in Microsoft Project. FromResetableTask reads the saved start, finish, duration
 * and percent complete from an IResetableMSPTask and the live values from its MSPTask. It fills
 * the paired Original and Current properties, then derives the four "Same" flags from those pairs.
 * The EpplusTableColumn attributes give each property's header text and its position among the
 * table's columns.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using MSProjectUtilities.Tasks;
using OfficeOpenXml.Attributes;
using System;
using System.Linq;

namespace TalteRo.Sanitization
{
    //this class is used for the excel/epplus report
    public class ChangedTaskModel
    {

        /// <summary>
        /// The Order values 1 to 13 set the column sequence in the generated table, so a new column
        /// needs an Order number that fits among these.
        /// </summary>
        [EpplusTableColumn(Header = "Unique ID", Order = 1)]
        public int Unique_ID { get; set; }

        [EpplusTableColumn(Header = "Original Start", Order = 2)]
        public DateTime Original_Start { get; set; }

        [EpplusTableColumn(Header = "Current Start", Order = 3)]
        public DateTime Current_Start { get; set; }

        [EpplusTableColumn(Header = "Original Finish", Order = 4)]
        public DateTime Original_Finish { get; set; }

        [EpplusTableColumn(Header = "Current Finish", Order = 5)]
        public DateTime Current_Finish { get; set; }

        private string _originalDuration;

        [EpplusTableColumn(Header = "Original Duration", Order = 6)]
        public string Original_Duration
        {
            get { return _originalDuration; }
            set { _originalDuration = value; }
        }
        private string _currentDuration;

        [EpplusTableColumn(Header = "Current Duration", Order = 7)]
        public string Current_Duration
        {
            get { return _currentDuration; }
            set { _currentDuration = value; }
        }

        /// <summary>
        /// Values are fractions rather than percents: 0.5 is shown as 50% by the "0%" number
        /// format.
        /// </summary>
        [EpplusTableColumn(Header = "Original % Complete", Order = 8, NumberFormat = "0%")]
        public double OriginalPercentComplete { get; set; }

        [EpplusTableColumn(Header = "Current % Complete", Order = 9, NumberFormat = "0%")]
        public double CurrentPercentComplete { get; set; }

        /// <summary>
        /// The four flags have private setters, so only FromResetableTask sets them; a model built
        /// any other way leaves them at false.
        /// </summary>
        [EpplusTableColumn(Header = "Same Start?", Order = 10)]
        public bool IsStartDateSame { get; private set; }

        [EpplusTableColumn(Header = "Same Finish?", Order = 11)]
        public bool IsFinishDateSame { get; private set; }

        [EpplusTableColumn(Header = "Same Duration?", Order = 12)]
        public bool IsDurationTheSame { get; private set; }

        [EpplusTableColumn(Header = "Same % Complete?", Order = 13)]
        public bool IsPercentCompleteTheSame { get; private set; }

        /// <summary>
        /// Creates a <see cref="ChangedTaskModel"/> from the IResetableMSPTask that is passed in
        /// </summary>
        /// <param name="rt">The reset-able MSPTask to base the original and current start from</param>
        /// <returns>new ChangedTaskModel</returns>
        public static ChangedTaskModel FromResetableTask(IResetableMSPTask rt)
        {
            // Start and Finish are unboxed with casts, which throw InvalidCastException if the
            // interop value is not a DateTime. Percent complete is divided by 100, so a saved 40
            // and a current 75 become 0.4 and 0.75.
            var editedModel = new ChangedTaskModel()
            {
                Unique_ID = rt.UniqueID,
                Original_Start = rt.SavedForecastStart,
                Current_Start = (DateTime)rt.MSPTask.Start,
                Original_Finish = rt.SavedForecastFinish,
                Current_Finish = (DateTime)rt.MSPTask.Finish,
                OriginalPercentComplete = (double)rt.SavedPctComplete / 100,
                CurrentPercentComplete = (double)rt.MSPTask.PercentComplete / 100,
            };

            // The flags are set after the initializer because they compare values the initializer
            // has just assigned.
            editedModel.IsStartDateSame = editedModel.Original_Start == editedModel.Current_Start;
            editedModel.IsFinishDateSame = editedModel.Original_Finish == editedModel.Current_Finish;
            editedModel.IsPercentCompleteTheSame = editedModel.OriginalPercentComplete == editedModel.CurrentPercentComplete;
            // One unit, read from the task's current Duration field, formats both the saved and
            // the current duration, so both strings use the same unit and can be compared as text
            // below.
            var durationUnit = MSPDurationUtilities.GetDurationUnitType(rt.MSPTask.GetField(PjField.pjTaskDuration));

            editedModel.Original_Duration = MSPDurationUtilities.ConvertDurationMinutesToDurationString(System.Convert.ToInt32(rt.SavedDuration), durationUnit, rt.MSPTask.ProjectObject());
            editedModel.Current_Duration = MSPDurationUtilities.ConvertDurationMinutesToDurationString(System.Convert.ToInt32(rt.MSPTask.Duration), durationUnit, rt.MSPTask.ProjectObject());

            // Durations are compared as formatted strings, not as minute counts.
            editedModel.IsDurationTheSame = editedModel.Original_Duration == editedModel.Current_Duration;

            return editedModel;
        }
    }
}
