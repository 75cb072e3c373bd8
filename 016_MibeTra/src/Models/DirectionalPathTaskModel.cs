/*
 * Turns one directional-path task, together with its path focus point, into a bindable row that
 * can be exported as a table. The focus task's name and UID fill the first two columns, and the
 * path task fills the shared base columns. The path's driving slack is formatted in days using the
 * path task's project.
 */
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.DirectionalPath;
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml.Attributes;

namespace MibeTra.Models
{
    public class DirectionalPathTaskModel : DependencyPathTaskModel
    {
        private string _drivingSlack;
        private string _drag;

        /// <summary>
        /// The focus columns are plain auto-properties, so unlike the other columns, changing them
        /// raises no PropertyChanged.
        /// </summary>
        [EpplusTableColumn(Header = "Focus Task Name", Order = 1)]
        public string FocusTaskName { get; set; }
        [EpplusTableColumn(Header = "Focus Task UID", Order = 2)]
        public int FocusTaskUID { get; set; }
        [EpplusTableColumn(Header = "Driving Slack", Order = 7)]
        public string DrivingSlack
        {
            get { return _drivingSlack; }
            set { SetProperty(ref _drivingSlack, value); }
        }
        [EpplusTableColumn(Header = "Drag", Order = 8)]
        public string Drag
        {
            get { return _drag; }
            set { SetProperty(ref _drag, value); }
        }

        public static DirectionalPathTaskModel FromDirectionalPathTask(DirectionalPathTask dpt, PathFocusPoint pfp)
        {
            // Drag is written as the fixed text NA rather than computed; the UID comes from the
            // focus point itself and the name from its task.
            return new DirectionalPathTaskModel
            {
                FocusTaskName = pfp.PointTask.Name,
                FocusTaskUID = pfp.UniqueID,
                UniqueID = dpt.UniqueID,
                Name = dpt.PathTask.Name,
                StartDate = dpt.Start,
                StartDateText = dpt.Start.ToShortDateString(),
                FinishDate = dpt.Finish,
                FinishDateText = dpt.Finish.ToShortDateString(),
                DrivingSlack = dpt.PathDrivingSlack
                        .ConvertDurationMinutesToDurationString(PjFormatUnit.pjDays, 
                            dpt.PathTask.ProjectObject()),
                TraceLog = dpt.TraceLog,
                Drag = "NA",
                Project = dpt.Project
            };
        }
    }
}
