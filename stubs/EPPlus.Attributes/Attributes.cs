// Stands in for the EPPlus 5 column attributes (namespace OfficeOpenXml.Attributes), which the served EPPlus 4.5.3.3 lacks.
using System;

namespace OfficeOpenXml.Attributes
{
    /// <summary>Header text, column order and number format of a property loaded into a sheet.</summary>
    [AttributeUsage(AttributeTargets.Property | AttributeTargets.Field)]
    public class EpplusTableColumnAttribute : Attribute
    {
        public string Header { get; set; }
        public int Order { get; set; } = int.MaxValue;
        public string NumberFormat { get; set; }
    }

    /// <summary>Leaves the property out of the loaded columns.</summary>
    [AttributeUsage(AttributeTargets.Property | AttributeTargets.Field)]
    public class EpplusIgnore : Attribute
    {
    }
}
