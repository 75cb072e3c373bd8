using CyraVik.Common.Forms.Events;
using Prism.Events;
using Prism.Ioc;
using Prism.Mvvm;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace CyraVik.Common.Forms.Models
{
    /// <summary>
    /// One source column a mapping can point at: ID is the column address (A, B, ...), CustomName its header text.
    /// </summary>
    public class DataMappingSelection
    {
        public string ID { get; set; }

        public string CustomName { get; set; }
    }

    /// <summary>
    /// Maps one requested property onto a source column. Choosing another column publishes
    /// DataMappingChangedEvent, so the importer reloads the records of that property.
    /// </summary>
    public class DataMappingModel : BindableBase
    {
        private DataMappingSelection _currentSelection;

        public string PropertyName { get; set; }

        public ObservableCollection<DataMappingSelection> SelectionOptions { get; set; }

        public DataMappingSelection CurrentSelection
        {
            get { return _currentSelection; }
            set
            {
                if (SetProperty(ref _currentSelection, value) && value != null)
                    ContainerLocator.Container.Resolve<IEventAggregator>().GetEvent<DataMappingChangedEvent>().Publish(this);
            }
        }
    }

    /// <summary>
    /// A table of the data source (a worksheet) with the headers of its columns.
    /// </summary>
    public class DataTableModel
    {
        private readonly List<DataMappingSelection> _columnHeaders = new List<DataMappingSelection>();

        public DataTableModel(string name)
        {
            Name = name;
        }

        public string Name { get; }

        public void AddColumnHeader(string headerContent, string headerAddress)
        {
            _columnHeaders.Add(new DataMappingSelection { ID = headerAddress, CustomName = headerContent });
        }

        public DataMappingSelection[] GetColumnHeaders() => _columnHeaders.ToArray();
    }
}
