using Prism.Ioc;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using MSProjectUtilities.Tasks;
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;
using CyraVik.Common.TextServices;
using System.Collections.ObjectModel;
using System.Linq;

namespace MibeTra.Models
{
    /// <summary>
    /// Editable custom task type definition: a task type name matched when a chosen task field
    /// meets a condition against a value, plus field objects for display.
    /// </summary>
    public class DetailedMSPTaskTypeDefinition : BindableBase
    {
        /// <summary>
        /// The task type that is being defined (custom).
        /// </summary>
        public string TaskType { get; set; }
        /// <summary>
        /// The task field that defines the task type.
        /// </summary>
        public PjField Field { get; set; }
        /// <summary>
        /// The available options for the fields.
        /// </summary>
        public PjField[] FieldOptions { get; set; }
        /// <summary>
        /// The condition for the field.
        /// </summary>
        private StringEvaluationCondition condition;
        public StringEvaluationCondition Condition
        {
            get { return condition; }
            set { SetProperty(ref condition, value); }
        }
        /// <summary>
        /// The definition of the task type in terms of the field.
        /// </summary>
        private string val;
        public string Value
        {
            get { return val; }
            set { SetProperty(ref val, value); }
        }
        /// <summary>
        /// The detailed options.
        /// </summary>
        private ObservableCollection<IMSPField> detailedFieldOptions;
        public ObservableCollection<IMSPField> DetailedFieldOptions
        {
            get { return detailedFieldOptions; }
            set { SetProperty(ref detailedFieldOptions, value); }
        }
        /// <summary>
        /// The detailed version of the field, used for viewing and display.
        /// </summary>
        private IMSPField detailedField;
        public IMSPField DetailedField
        {
            get { return detailedField; }
            set { SetProperty(ref detailedField, value); }
        }
        /// <summary>
        /// Gets if the object is sufficiently defined.
        /// Determined by having set the TaskType, Value,
        /// and Field.
        /// </summary>
        public bool IsDefined { get { return GetIsDefined(); } }
        public DetailedMSPTaskTypeDefinition()
        {
            this.DetailedFieldOptions = new ObservableCollection<IMSPField>();
            // Keeps Field in step with the detailed field chosen in the view.
            this.PropertyChanged += DetailedMSPTaskTypeDefinition_PropertyChanged;
        }
        private void DetailedMSPTaskTypeDefinition_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Setting DetailedField to null leaves Field as it is.
            if (e.PropertyName == "DetailedField" && this.DetailedField != null)
            {
                this.Field = this.DetailedField.FieldConstant;
            }
        }
        private bool GetIsDefined()
        {
            var c1 = string.IsNullOrWhiteSpace(this.TaskType);
            var c2 = string.IsNullOrWhiteSpace(this.Value);
            // pjFieldNone counts as no field chosen.
            var c3 = this.Field == PjField.pjFieldNone;
            if ((c1 || c2 || c3)) { return false; }
            return true;
        }
        /// <summary>
        /// Creates an instance of an MSPTaskTypeDefinition from this object.
        /// </summary>
        public MSPTaskTypeDefinition ToMSPTaskTypeDefinition()
        {
            MSPTaskTypeDefinition tt = new MSPTaskTypeDefinition();
            tt.TaskType = this.TaskType;
            tt.Field = this.Field;
            // The same options array is handed over, not copied.
            tt.FieldOptions = this.FieldOptions;
            tt.Condition = this.Condition;
            tt.Value = this.Value;
            return tt;
        }

        /// <summary>
        /// Creates an instance of a DetailedMSPTaskTypeDefinition from an
        /// IMSPTaskTypeDefinition.
        /// </summary>
        public static DetailedMSPTaskTypeDefinition FromMSPTaskTypeDefinition(IMSPTaskTypeDefinition taskTypeDefinition)
        {
            DetailedMSPTaskTypeDefinition tt = new DetailedMSPTaskTypeDefinition();
            // A null source returns an empty, undefined definition.
            if (taskTypeDefinition != null)
            {
                tt.TaskType = taskTypeDefinition.TaskType;
                tt.Field = taskTypeDefinition.Field;
                tt.FieldOptions = taskTypeDefinition.FieldOptions;
                tt.Condition = taskTypeDefinition.Condition;
                tt.Value = taskTypeDefinition.Value;
                // The application is resolved from the container to build display field objects
                // for each option.
                var mspApp = ContainerLocator.Container.Resolve<IMSPApp>();
                tt.FieldOptions.ToList()
                    .ForEach(f => tt.DetailedFieldOptions.Add(MSPField.FromFieldConstant(f, mspApp.Application)));
                // With no field set, the option that represents a null field is selected;
                // otherwise the option with the matching constant, or null if none matches.
                if (taskTypeDefinition.Field == PjField.pjFieldNone)
                {
                    // Setting DetailedField triggers the handler, which sets Field again from the
                    // selected option.
                    tt.DetailedField = tt.DetailedFieldOptions.Where(f => f.IsNull).FirstOrDefault();
                }
                else
                {
                    tt.DetailedField = tt.DetailedFieldOptions.Where(f => taskTypeDefinition.Field == f.FieldConstant)
                        .FirstOrDefault();
                }
            }
            return tt;
        }
    }
}
