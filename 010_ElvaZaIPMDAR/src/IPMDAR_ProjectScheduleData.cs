/*
 * Carries the project-wide status, current start and current finish dates, which are always
 * present, along with nullable baseline and actual dates that a project may leave unset, plus a
 * duration unit.
 */
using ElvaZa.IPMDAR.Enums;
using System;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_ProjectScheduleData
    {
        public DateTime StatusDate { get; set; }
        public DateTime CurrentStartDate { get; set; }
        public DateTime CurrentFinishDate { get; set; }
        public DateTime? BaselineStartDate { get; set; }
        public DateTime? BaselineFinishDate { get; set; }
        public DateTime? ActualStartDate { get; set; }
        public DateTime? ActualFinishDate { get; set; }
        public IPMDARDurationUnit DurationUnitsID { get; set; }
    }
}
