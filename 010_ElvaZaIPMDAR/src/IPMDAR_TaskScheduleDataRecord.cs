/*
 * Holds one task's schedule figures keyed by TaskID and CalendarID. Current, early and late dates,
 * current duration, free and total float, the critical path flag and calculated percent complete
 * always carry a value. Driving path, baseline duration and dates, start and finish variances,
 * physical percent, remaining duration and actual dates are nullable, so a record can leave them
 * unset.
 */
using ElvaZa.IPMDAR.Enums;
using System;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_TaskScheduleDataRecord
    {
        public string TaskID { get; set; }
        public string CalendarID { get; set; }
        public double CurrentDuration { get; set; }
        public DateTime CurrentStartDate { get; set; }
        public DateTime CurrentFinishDate { get; set; }
        public DateTime EarlyStartDate { get; set; }
        public DateTime EarlyFinishDate { get; set; }
        public DateTime LateStartDate { get; set; }
        public DateTime LateFinishDate { get; set; }
        public double FreeFloatDuration { get; set; }
        public double TotalFloatDuration { get; set; }
        public bool OnCriticalPath { get; set; }
        public bool? OnDrivingPath { get; set; }
        public double? BaselineDuration { get; set; }
        public DateTime? BaselineStartDate { get; set; }
        public DateTime? BaselineFinishDate { get; set; }
        public double? StartVarianceDuration { get; set; }
        public double? FinishVarianceDuration { get; set; }
        public double CalculatedPercentComplete { get; set; }
        public double? PhysicalPercentComplete { get; set; }
        public double? RemainingDuration { get; set; }
        public DateTime? ActualStartDate { get; set; }
        public DateTime? ActualFinishDate { get; set; }
    }
    
}
