/*
 * Controls how the grid model exports through EPPlus: SearchableText is left out, while Lag and
 * Driving Slack become columns at orders 15 and 18.
 */
using OfficeOpenXml.Attributes;

namespace MibeTra.Models
{
    public partial class ExternalDependencyDataGridModel
    {
        [EpplusIgnore]
        public string SearchableText { get; private set; }

        [EpplusTableColumn(Header = "Lag", Order = 15)]
        public string LagString { get; set; }

        [EpplusTableColumn(Header = "Driving Slack", Order = 18)]
        public string DrivingSlackString { get; set; }
    }
}
