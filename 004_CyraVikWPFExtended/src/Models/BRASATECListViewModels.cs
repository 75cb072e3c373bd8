using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Media;
using Prism.Mvvm;

namespace CyraVik.WPF.Extended.BRASATECListViewNS.Models
{
    /// <summary>One cell of a list view row: the column it belongs to and its text.</summary>
    public class Row
    {
        public string Column { get; set; }
        public string Value { get; set; }
    }

    /// <summary>A row of SSIListView: an icon, a name and one cell per column; the view hides it through IsVisible.</summary>
    public interface ISSIListViewItemsSourceModel : INotifyPropertyChanged
    {
        string Name { get; set; }
        ImageSource Icon { get; set; }
        bool IsVisible { get; set; }
        bool IsSelected { get; set; }
        ObservableCollection<Row> KeyValuePairs { get; set; }
        string GetName2(string column);
    }

    public class BRASATECListViewItemsSourceModel : BindableBase, ISSIListViewItemsSourceModel
    {
        private string name;
        private ImageSource icon;
        private bool isVisible = true, isSelected;
        private ObservableCollection<Row> keyValuePairs = new ObservableCollection<Row>();

        public string Name { get => name; set => SetProperty(ref name, value); }
        public ImageSource Icon { get => icon; set => SetProperty(ref icon, value); }
        public bool IsVisible { get => isVisible; set => SetProperty(ref isVisible, value); }
        public bool IsSelected { get => isSelected; set => SetProperty(ref isSelected, value); }
        public ObservableCollection<Row> KeyValuePairs { get => keyValuePairs; set => SetProperty(ref keyValuePairs, value); }

        /// <summary>The text of the given column, or Name when the row has no such column.</summary>
        public string GetName2(string column) => KeyValuePairs?.FirstOrDefault(x => x.Column == column)?.Value ?? Name;

        public override string ToString() => string.Join(" ", KeyValuePairs?.Select(x => x.Value) ?? new[] { Name });
    }
}
