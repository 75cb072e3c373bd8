/*
 * Pairs a source field with a target field for binding. It keeps the two choice lists in step with
 * the selections by listening to its own PropertyChanged. Setting Fields resets both lists to
 * copies of it, and setting a source narrows the target list to fields of the same data type.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Utilities;
using Prism.Mvvm;
using TalteRo;
using CyraVik.Common.Extensions;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;

namespace MibeTra.Models
{
    public class MSPFieldMapping<T> : BindableBase
        where T : class, IMSPField
    {
        private T _mapFromField;
        public T MapFromField
        {
            get { return _mapFromField; }
            set { SetProperty(ref _mapFromField, value); }
        }

        private T _mapToField;
        public T MapToField
        {
            get { return _mapToField; }
            set { SetProperty(ref _mapToField, value); }
        }

        private IEnumerable<T> _fields;
        public IEnumerable<T> Fields
        {
            get { return _fields; }
            set { SetProperty(ref _fields, value); }
        }

        private ObservableCollection<T> _mapFromFields;
        public ObservableCollection<T> MapFromFields
        {
            get { return _mapFromFields; }
            set { SetProperty(ref _mapFromFields, value); }
        }

        private ObservableCollection<T> _mapToFields;
        public ObservableCollection<T> MapToFields
        {
            get { return _mapToFields; }
            set { SetProperty(ref _mapToFields, value); }
        }

        public MSPFieldMapping()
        {
            // Subscribing in the constructor means the handler runs for every property change made
            // through SetProperty, including the list replacements the handler makes itself.
            this.PropertyChanged += MSPFieldMapping_PropertyChanged;
        }

        private void MSPFieldMapping_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(Fields))
            {
                // Both lists are new collections built from Fields, so later filtering of
                // MapToFields leaves Fields and MapFromFields unchanged; assigning a null Fields
                // makes these constructors throw.
                MapFromFields = new ObservableCollection<T>(this.Fields);
                MapToFields = new ObservableCollection<T>(this.Fields);
            }

            // Requires Fields to be non-null when a non-null source is set; the source
            // itself is excluded, so a field never maps to itself.
            if (e.PropertyName == nameof(MapFromField) && MapFromField != null)
            {
                // Example: with a Text source, only the other Text fields remain as targets.
                // Clearing the source to null leaves MapToFields as last filtered, and MapToField
                // is never cleared here.
                var filteredFields =
                    Fields.Where(
                        f => f.DataType == MapFromField.DataType
                        && f.FieldConstant != MapFromField.FieldConstant);

                MapToFields = new ObservableCollection<T>(filteredFields);
            }
        }
    }
}
