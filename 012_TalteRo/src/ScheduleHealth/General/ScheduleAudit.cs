/*
 * Defines the bindable base for a schedule audit: its name, description, target, inspection object
 * type and audit type. At construction it creates its own result object from itself and resets it.
 * It then subscribes to the target's PropertyChanged, so any change to the target recalculates
 * that result.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Mvvm;

namespace TalteRo.ScheduleHealth.General
{
    public abstract class ScheduleAudit : BindableBase, IScheduleAudit
    {
        #region Properties
        private string name;

        private string description;

        public string Name
        {
            get => name;
            set => SetProperty(ref name, value);
        }

        public string Description
        {
            get => description;
            set => SetProperty(ref description, value);
        }

        /// <summary>
        /// Excluded from JSON, so a serialized audit carries its settings but not its result; the
        /// constructor builds a fresh result.
        /// </summary>
        [JsonIgnore]
        public IAdvancedScheduleAuditResult Result { get; protected set; }

        /// <summary>
        /// Initialized before the constructor body runs, so the subscription there always has an
        /// object. Replacing Target through the internal setter leaves the handler attached to the
        /// first target.
        /// </summary>
        public ScheduleAuditTarget Target { get; internal set; } = new ScheduleAuditTarget();

        public InspectionObjectType InspectionObject { get; internal set; }

        public AuditType AuditType { get; internal set; }
        #endregion

        #region Constructors

        /// <summary>
        /// Internal, so only types in this assembly can derive from the class. The result is
        /// created before the subscription, so the handler finds a result to recalculate.
        /// </summary>
        internal ScheduleAudit()
        {
            Result = AdvancedScheduleAuditResult.FromAudit(this);
            Result.Reset();

            Target.PropertyChanged += Target_PropertyChanged;
        }
        #endregion

        #region Methods

        private void Target_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            Result?.Calculate();
        }
        #endregion
    }
}
