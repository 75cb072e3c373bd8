/*
 * Declares two task contracts. One is a disposable snapshot of one task's scheduling values that
 * can be compared with the live task and written back in parts. The other ties a task type name to
 * a field, a string condition and a value.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

using Forms = System.Windows.Forms;

using MSProject = Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;
using MSProjectUtilities.MultiProject;

namespace MSProjectUtilities
{
    // *************** Class Start: Tasks ***************
    namespace Tasks
    {
        /// <summary>
        /// Saved values are read-only. Actual, constraint and baseline dates are nullable while the
        /// forecast dates are not; duration, percent complete and work are held as Object.
        /// </summary>
        public interface IResetableMSPTask : IDisposable
        {
            DateTime? SavedActualFinish { get; }
            DateTime? SavedActualStart  { get; }
            DateTime? SavedConstraintDate { get; }
            MSProject.PjConstraint SavedConstraintType { get; }
            Object SavedDuration  { get; }
            DateTime SavedForecastFinish { get; }
            DateTime SavedForecastStart { get; }
            Object SavedPctComplete { get; }
            String SavedResumeDate  { get; }
            Object SavedRemainingWorkMinutes { get; }
            DateTime? SavedBaselineStart { get; }
            DateTime? SavedBaselineFinish { get; }
            Object SavedBaselineDurationMinutes { get;  }
            MSProject.PjTaskFixedType SavedType  { get; }
            List<ResetableSplitPart> SavedSplitParts  { get; }
            int UniqueID { get; }
            MSProject.Task MSPTask { get;  }

            bool IsTaskTheSameStartAndFinish();
            bool IsTaskTheSameDuration();
            bool IsTaskTheSamePercentComplete();

            /// <summary>
            /// The integrated project helper is optional and defaults to null, so this reset can be
            /// called without a master-project context.
            /// </summary>
            void ResetActualAndForecastDates(IMSPIntegratedProjectHelper integratedProjectHelper = null);
            void ResetBaselineDatesAndDuration();
            void ResetWork();
        }

        public interface IMSPTaskTypeDefinition
        {
            string TaskType { get; set; }
            MSProject.PjField Field { get; set; }
            StringEvaluationCondition Condition { get; set; }
            string Value { get; set; }
            bool IsDefined { get; }
            MSProject.PjField[] FieldOptions { get; set; }
        }
    }
    // *************** Class End: Tasks ***************
}
