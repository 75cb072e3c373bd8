/*
 * Holds one grid cell's string; the parameterless constructor leaves Value null until it is set.
 */
using CyraVik.WPF.Extended.BRASATECPrimitiveDataGridModels;

namespace CyraVik.WPF.Extended
{
    public class DataColumnRecord : IDataColumnRecord
    {
        public string Value { get; set; }

        public DataColumnRecord(string val)
        {
            Value = val;
        }

        public DataColumnRecord()
        {
        }
    }
}
