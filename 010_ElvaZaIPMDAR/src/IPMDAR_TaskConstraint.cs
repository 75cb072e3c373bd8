/*
 * Attaches one constraint to the task named by TaskID, with its type, a free-text
 * OtherConstraintType and a date.
 */
using ElvaZa.IPMDAR.Enums;
using System;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_TaskConstraint
    {
        public string TaskID { get; set; }
        public TaskConstraintType ConstraintTypeID { get; set; }
        public string OtherConstraintType { get; set; }
        public DateTime ConstraintDate { get; set; }
    }
}
