/*
 * Describes one resource by string ID and name, with element of cost and comments.
 */
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_Resource
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public ElementOfCost ElementOfCostID { get; set; }
        public string Comments { get; set; }
    }
}
