/*
 * Turns one connecting-path task from dependency analysis into a bindable row that can be exported
 * as a table. It adds two driving-slack columns to the shared path columns of
 * DependencyPathTaskModel. Its factory fills all ten columns from the analysis result.
 */
using TalteRo.DependencyAnalysis.ConnectingPath;
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml.Attributes;

namespace MibeTra.Models
{
    public class ConnectingPathTaskModel : DependencyPathTaskModel
    {
        private string _drivingSlackFromStartTask;
        private string _drivingSlackToEndTask;

        /// <summary>
        /// Orders 7 and 8 put the slack columns after the base class's Start (5) and Finish (6)
        /// columns and before Trace Log (9).
        /// </summary>
        [EpplusTableColumn(Header = "Driving Slack from Start", Order = 7)]
        public string DrivingSlackFromStartTask
        {
            get { return _drivingSlackFromStartTask; }
            set { SetProperty(ref _drivingSlackFromStartTask, value); }
        }
        [EpplusTableColumn(Header = "Driving Slack to End", Order = 8)]
        public string DrivingSlackToEndTask
        {
            get { return _drivingSlackToEndTask; }
            set { SetProperty(ref _drivingSlackToEndTask, value); }
        }

        public static ConnectingPathTaskModel FromConnectingPathTask(ConnectingPathTask cpt)
        {
            // The project is fetched once from the path task and passed to both slack conversions,
            // which format minutes as a duration in days.
            Project p = cpt.PathTask.ProjectObject();
            return new ConnectingPathTaskModel
            {
                UniqueID = cpt.UniqueID,
                Name = cpt.PathTask.Name,
                StartDate = cpt.Start,
                StartDateText = cpt.Start.ToShortDateString(),
                FinishDate = cpt.Finish,
                FinishDateText = cpt.Finish.ToShortDateString(),
                DrivingSlackFromStartTask = cpt.DrivingSlackMinutesFromStartTask
                        .ConvertDurationMinutesToDurationString(PjFormatUnit.pjDays, p),
                DrivingSlackToEndTask = cpt.DrivingSlackMinutesToEndTask
                        .ConvertDurationMinutesToDurationString(PjFormatUnit.pjDays, p),
                TraceLog = cpt.TraceLog,
                Project = cpt.Project
            };
        }
    }
}
