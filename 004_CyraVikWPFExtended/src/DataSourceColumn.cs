/*
 * Describes one grid column: header text matched by name lookups, a width share starting at 1, and
 * a record collection created for each instance.
 */
using CyraVik.WPF.Extended.BRASATECPrimitiveDataGridModels;

namespace CyraVik.WPF.Extended
{
    public class DataSourceColumn : IDataSourceColumn
    {
        public string Header { get; set; }

        public double WidthPercentage { get; set; } = 1d;

        public BRASATECPrimitiveDataGridObservableCollection<IDataColumnRecord> Records { get; set; } = new BRASATECPrimitiveDataGridObservableCollection<IDataColumnRecord>();
    }
}
