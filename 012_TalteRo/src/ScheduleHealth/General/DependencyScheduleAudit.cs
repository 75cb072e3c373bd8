/*
 * Serves as the abstract base for audits that evaluate one TaskDependency at a time, extending
 * ScheduleAudit with ten bindable boolean options. Each option is kept in its own private field
 * and written through SetProperty, so bound views are notified when it changes. Subclasses
 * implement Run to turn one dependency into an AuditedItemResult. ItemIsAuditable accepts every
 * dependency.
 */
using System;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;

namespace TalteRo.ScheduleHealth.General
{
    public abstract class DependencyScheduleAudit : ScheduleAudit
    {
        #region Properties
        private bool runOnFinishToStart;
        private bool runOnStartToStart;
        private bool runOnFinishToFinish;
        private bool runOnStartToFinish;
        private bool runOnDependencyFrom100PercentComplete;
        private bool runOnDependencyTo100PercentComplete;
        private bool runOnDependencyFromZeroPercentComplete;
        private bool runOnDependencyToZeroPercentComplete;
        private bool runOnDependencyFromInProgress;
        private bool runOnDependencyToZeroInProgress;

        /// <summary>
        /// SetProperty from Prism's BindableBase stores the value and raises PropertyChanged only
        /// when the value actually changes.
        /// </summary>
        public bool RunOnFinishToStart
        {
            get => runOnFinishToStart;
            set => SetProperty(ref runOnFinishToStart, value);
        }

        public bool RunOnStartToStart
        {
            get => runOnStartToStart;
            set => SetProperty(ref runOnStartToStart, value);
        }

        public bool RunOnFinishToFinish
        {
            get => runOnFinishToFinish;
            set => SetProperty(ref runOnFinishToFinish, value);
        }

        public bool RunOnStartToFinish
        {
            get => runOnStartToFinish;
            set => SetProperty(ref runOnStartToFinish, value);
        }

        public bool RunOnDependencyFrom100PercentComplete
        {
            get => runOnDependencyFrom100PercentComplete;
            set => SetProperty(ref runOnDependencyFrom100PercentComplete, value);
        }

        public bool RunOnDependencyTo100PercentComplete
        {
            get => runOnDependencyTo100PercentComplete;
            set => SetProperty(ref runOnDependencyTo100PercentComplete, value);
        }

        public bool RunOnDependencyFromZeroPercentComplete
        {
            get => runOnDependencyFromZeroPercentComplete;
            set => SetProperty(ref runOnDependencyFromZeroPercentComplete, value);
        }

        public bool RunOnDependencyToZeroPercentComplete
        {
            get => runOnDependencyToZeroPercentComplete;
            set => SetProperty(ref runOnDependencyToZeroPercentComplete, value);
        }

        public bool RunOnDependencyFromInProgress
        {
            get => runOnDependencyFromInProgress;
            set => SetProperty(ref runOnDependencyFromInProgress, value);
        }

        /// <summary>
        /// Backed by the runOnDependencyToZeroInProgress field.
        /// </summary>
        public bool RunOnDependencyToInProgress
        {
            get => runOnDependencyToZeroInProgress;
            set => SetProperty(ref runOnDependencyToZeroInProgress, value);
        }

        /// <summary>
        /// Delegate from one dependency to its result; it is assignable only within this assembly.
        /// </summary>
        internal Func<TaskDependency, AuditedItemResult> auditFunction;
        #endregion

        #region Methods
        /// <summary>
        /// Each subclass decides here how one dependency is judged.
        /// </summary>
        public abstract AuditedItemResult Run(TaskDependency tDep);

        /// <summary>
        /// Returns true for every dependency, so no dependency is filtered out at this level.
        /// </summary>
        public bool ItemIsAuditable(TaskDependency tDep)
        {
            bool returnVal = true;

            return returnVal;
        }
        #endregion
    }
}
