/*
 * Links a predecessor to a successor task by ID, with a relationship type, a nullable lag duration
 * and a lag calendar ID.
 */
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_TaskRelationship
    {
        public string PredecessorTaskID { get; set; }
        public string SuccessorTaskID { get; set; }
        public TaskRelationhipType RelationshipTypeID { get; set; }
        public double? LagDuration { get; set; }
        public string LagCalendarID { get; set; }
    }
}
