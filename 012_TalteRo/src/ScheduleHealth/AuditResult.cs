/*
 * Scores one schedule audit by counting audited items and failed items, and keeps the related
 * fields bindable through Prism change notification. Each Update call raises the counts and
 * records failures. Every change to Numerator or Denominator raises PropertyChanged, and the
 * object's own handler reacts by running Calculate, which sets Score and then Passed. FailedItems
 * is watched so that HasFailedItems follows its count. Instances are made only through FromAudit,
 * which ties each result to its audit.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;
using System;
using System.Collections.ObjectModel;
using System.Linq;

namespace TalteRo.ScheduleHealth
{
    /// <summary>
    /// Holds the pass flag and the owning audit. Both have protected setters, so only derived
    /// classes assign them, and each assignment raises change notification.
    /// </summary>
    public abstract class SimpleScheduleAuditResult : BindableBase
    {
        protected bool passed;
        protected IScheduleAudit audit;

        public bool Passed
        {
            get => passed;
            protected set => SetProperty(ref passed, value);
        }
        public IScheduleAudit Audit
        {
            get => audit;
            protected set => SetProperty(ref audit, value);
        }

        protected SimpleScheduleAuditResult()
        {
        }
    }

    public class AdvancedScheduleAuditResult : SimpleScheduleAuditResult, IAdvancedScheduleAuditResult
    {
        /// <summary>
        /// The constructor subscribes to this instance's CollectionChanged, so adding or clearing
        /// items keeps HasFailedItems in step.
        /// </summary>
        private ObservableCollection<FailedItemModel> failedItems = new ObservableCollection<FailedItemModel>();

        public ObservableCollection<FailedItemModel> FailedItems
        {
            get => failedItems;
            private set => SetProperty(ref failedItems, value);
        }

        private bool hasFailedItems;
        public bool HasFailedItems
        {
            get => hasFailedItems;
            private set => SetProperty(ref hasFailedItems, value);
        }
        /// <summary>
        /// Counts failed items; Update raises it and Reset sets it to zero.
        /// </summary>
        private double numerator;
        public double Numerator
        {
            get => numerator;
            set => SetProperty(ref numerator, value);
        }
        /// <summary>
        /// Counts every non-null item passed to Update, whether it passed or failed.
        /// </summary>
        private double denominator;
        public double Denominator
        {
            get => denominator;
            set => SetProperty(ref denominator, value);
        }
        /// <summary>
        /// The fraction of audited items that failed, set only by Calculate.
        /// </summary>
        private double score;
        public double Score
        {
            get => score;
            private set => SetProperty(ref score, value);
        }

        /// <summary>
        /// Both handlers are attached here, before any Update call, so every later count change
        /// recalculates Score and Passed.
        /// </summary>
        private AdvancedScheduleAuditResult(IScheduleAudit parentAudit)
        {
            Audit = parentAudit;
            FailedItems.CollectionChanged += FailedTasks_CollectionChanged;
            PropertyChanged += ScheduleAuditResult_PropertyChanged;
        }

        public static IAdvancedScheduleAuditResult FromAudit(IScheduleAudit parentAudit)
        {
            return new AdvancedScheduleAuditResult(parentAudit);
        }

        private void ScheduleAuditResult_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Changes to Score, Passed and HasFailedItems also raise PropertyChanged, but they are
            // filtered out here, so Calculate cannot trigger itself.
            if (new[] { "Numerator", "Denominator" }.Contains(e.PropertyName))
            {
                Calculate();
            }
        }

        private void FailedTasks_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            HasFailedItems = GetHasFailedTasks();
        }

        private bool GetHasFailedTasks()
        {
            return FailedItems.Count > 0;
        }

        /// <summary>
        /// With a positive Denominator the score is the failed share; for example, 1 failure out of
        /// 4 items gives 0.25. A negative Denominator, or a zero Denominator with a nonzero
        /// Numerator, gives 0.
        /// </summary>
        private double GetScore()
        {
            if (Denominator > 0)
            {
                return Numerator / Denominator;
            }
            else if (Denominator == 0 && numerator == 0)
            {
                // With nothing audited, most audits score 1, and the critical path length index
                // audit scores 0. If Audit or its Name is null, the comparison yields null rather
                // than false, so the result is 0.
                if (Audit?.Name?.Equals("critical path length index", StringComparison.OrdinalIgnoreCase) == false)
                {
                    return 1;
                }
                return 0;
            }

            return 0;
        }

        /// <summary>
        /// Compares Score with the audit target's threshold using that target's condition. A
        /// missing audit, or a condition that no case matches, leaves the result false.
        /// </summary>
        private bool GetPassed()
        {
            bool result = false;
            if (Audit == null)
            {
                return result;
            }

            // A critical path length index audit with a path length of zero fails whatever its
            // score.
            if(Audit.Name.Equals("critical path length index", StringComparison.OrdinalIgnoreCase))
            {
                if ((Audit as DCMA.CriticalPathLengthIndexAudit).PathLength == 0)
                {
                    return result;
                }
            }

            switch (Audit.Target.Condition)
            {
                case EvaluationCondition.Equals:
                    if (Score == Audit.Target.Threshold)
                    {
                        result = true;
                    }
                    break;
                case EvaluationCondition.DoesNotEqual:
                    if (Score != Audit.Target.Threshold)
                    {
                        result = true;
                    }
                    break;
                case EvaluationCondition.IsGreaterThan:
                    if (Score > Audit.Target.Threshold)
                    {
                        result = true;
                    }
                    break;
                case EvaluationCondition.IsGreaterThanOrEqualTo:
                    if (Score >= Audit.Target.Threshold)
                    {
                        result = true;
                    }
                    break;
                case EvaluationCondition.IsLessThan:
                    if (Score < Audit.Target.Threshold)
                    {
                        result = true;
                    }
                    break;
                case EvaluationCondition.IsLessThanOrEqualTo:
                    if (Score <= Audit.Target.Threshold)
                    {
                        result = true;
                    }
                    break;
            }

            return result;
        }

        /// <summary>
        /// Null items are ignored, so they affect neither count. Raising Denominator first
        /// recalculates with that count, and a failure then recalculates again once Numerator has
        /// been raised.
        /// </summary>
        public void Update(AuditedItemResult air)
        {
            if (air != null)
            {
                Denominator++;
                if (!air.Passed)
                {
                    Numerator++;
                    FailedItems.Add(air.FailedItem);
                }
            }
        }

        /// <summary>
        /// Zeroing both counts recalculates only if a count changes. Once both are zero, GetScore
        /// takes its zero-denominator branch.
        /// </summary>
        public void Reset()
        {
            Numerator = 0;
            Denominator = 0;
            FailedItems.Clear();
        }

        /// <summary>
        /// Score must be set first, because GetPassed reads it.
        /// </summary>
        public void Calculate()
        {
            Score = GetScore();
            Passed = GetPassed();
        }
    }
}
