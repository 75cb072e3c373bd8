using Microsoft.Office.Interop.MSProject;
using ElvaZa.IPMDAR.Enums;
using ElvaZa.IPMDAR.Models;

namespace ElvaZa.IPMDAR
{
    /// <summary>
    /// This class generates a Schedule Performance Data set based on a supplied project.
    /// </summary>
    public interface ISPDGenerator
    {
        /// <summary>
        /// Builds the whole schedule performance data set from one open Microsoft Project document;
        /// the project object is a COM instance owned by the caller.
        /// </summary>
        SchedulePerformanceDataset CreateSchedulePerformanceDataSet(Project prj);
    }
}
