/*
 * Holds one bindable ignored-field row: the fields offered as choices and the field chosen for
 * that row. Replacing either property through SetProperty raises a change notification.
 */
using MSProjectUtilities.Fields;
using Prism.Mvvm;
using TalteRo;
using System.Collections.ObjectModel;
using System.Runtime.CompilerServices;

namespace MibeTra.Models
{
    public class IgnorableMSPField<T> : BindableBase
         where T : class, IMSPField
    {
        private ObservableCollection<T> _fields;
        public ObservableCollection<T> Fields
        {
            get { return _fields; }
            set { SetProperty(ref _fields, value); }
        }

        private T _selectedIgnoredField;
        public T SelectedIgnoredField
        {
            get { return _selectedIgnoredField; }
            set { SetProperty(ref _selectedIgnoredField, value); }
        }
    }
}
