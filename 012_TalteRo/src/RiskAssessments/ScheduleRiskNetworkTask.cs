/*
 * Models one task of a schedule risk network built from a Microsoft Project task, along with the
 * links between such tasks. At construction each task captures its start, actual and remaining
 * durations, calendar and derived split time as fixed original values. Current start, finish and
 * remaining duration stay writable and can be restored with Reset. Constraint type and date are
 * read from the underlying task only on first access and then cached. Each dependency stores its
 * from and to tasks, link type and lag, and whether the lag unit is elapsed.
 */
using System;
using System.Collections.Generic;
using MSP = Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;

namespace TalteRo.RiskAssessments
{
    public class ScheduleRiskNetworkTask : RiskAssessmentActivityBase
    {
        /// <summary>
        /// Guards the lazy read in SetConstraintDetails. Until it is true, _constraintType and
        /// _constraintDate still hold their defaults of ASAP and null.
        /// </summary>
        private bool _constraintDetailsSet = false;
        private bool _actualStartAlreadySet = false;
        private MSP.PjConstraint _constraintType = MSP.PjConstraint.pjASAP;
        private DateTime? _constraintDate = null;
        private bool _hasActualStart = false;
        private double _correlationCoefficient = 0;

        public bool IsMilestone { get; } = false;

        public MSP.Calendar TaskCalendar { get; }

        public MSP.PjConstraint ConstraintType
        {
            get
            {

                return GetConstraintType();
            }
        }
        public DateTime? ConstraintDate
        {
            get
            {
                return GetConstraintDate();
            }
        }
        public int OriginalRemainingDuration { get; }
        public int CurrentRemainingDuration { get; set; }
        public int RemainingDurationDelta
        {
            get
            {
                return GetRemainingDurationDelta();
            }
        }
        public DateTime OriginalStart { get; }
        public DateTime CurrentStart { get; set; }
        public DateTime CurrentFinish { get; set; }
        public bool HasActualStart { get; } = false;
        public int ActualDuration { get; } = 0;
        public bool IsSplit { get; } = false;
        public int FixedSplitDuration { get; } = 0;


        public int OriginalTotalDuration
        {
            get
            {
                // Sums worked, split and remaining time. For example, actual 960 plus split 1440
                // plus remaining 2400 gives 4800, which equals the calendar span that
                // GetSplitDuration measured.
                return ActualDuration + FixedSplitDuration + OriginalRemainingDuration;
            }
        }
        public int CurrentTotalDuration
        {
            get
            {
                return ActualDuration + FixedSplitDuration + CurrentRemainingDuration;
            }
        }
        public DurationUncertaintyInfo DurationUncertaintyDetails { get; set; } = null;
        public RiskOrOpportunityInfo RiskOrOpportunityDetails { get; set; } = null;
        public DistributionModeType DistributionMode { get; set; }
        public string CorrelationCode { get; set; }
        public double CorrelationCoefficient
        {
            get => _correlationCoefficient;
            // Rejects NaN, infinities and anything outside [-1, 1] before storing, so the square
            // root below never sees a negative argument.
            set
            {
                if (
                    double.IsNaN(value) ||
                    double.IsInfinity(value) ||
                    value < -1d ||
                    value > 1d)
                {
                    throw new ArgumentOutOfRangeException(nameof(value), "Correlation coefficient must be finite and between -1 and 1.");
                }
                _correlationCoefficient = value;
                // Keeps the coefficient squared plus this weight squared equal to 1. For example,
                // 0.6 gives sqrt(1 - 0.36) = 0.8, and a coefficient of ±1 gives 0.
                IndependentCorrelationWeight = Math.Sqrt(1d - value * value);
            }
        }
        /// <summary>
        /// Starts at 1, matching the default coefficient of 0.
        /// </summary>
        internal double IndependentCorrelationWeight { get; private set; } = 1d;
        internal CorrelationGroup CorrelationGroup { get; set; } = null;
        public bool IsKeyEvent { get; } = false;

        public List<NetworkTaskSensitivityInfo> Sensitivities { get; } = new List<NetworkTaskSensitivityInfo>();
        public Dictionary<int, ScheduleRiskNetworkDependency> BackwardDependencies { get; } = new Dictionary<int, ScheduleRiskNetworkDependency>();
        public Dictionary<int, ScheduleRiskNetworkDependency> ForwardDependencies { get; } = new Dictionary<int, ScheduleRiskNetworkDependency>();


        /// <summary>
        /// Order matters here: OriginalStart, TaskCalendar, ActualDuration and
        /// OriginalRemainingDuration must be set before GetSplitDuration runs, because it reads all
        /// of them.
        /// </summary>
        public ScheduleRiskNetworkTask(MSP.Task t, int uniqueID, MSP.Application prjApp) : base(t, uniqueID)
        {

            IsMilestone = t.Milestone;
            TaskCalendar = t.TaskCalendar();
            OriginalStart = t.ScheduledStart;
            CurrentStart = OriginalStart;
            CurrentFinish = OriginalFinish;
            ActualDuration = t.ActualDuration;
            OriginalRemainingDuration = t.RemainingDuration;
            CurrentRemainingDuration = OriginalRemainingDuration;
            // Any actual duration above zero marks the task as started.
            if (ActualDuration > 0)
            {
                HasActualStart = true;
            }
            else
            {
                HasActualStart = false;
            }
            FixedSplitDuration = GetSplitDuration(prjApp);
            if (FixedSplitDuration > 0)
            {
                IsSplit = true;
            }
            IsKeyEvent = false;
        }

        /// <summary>
        /// Reads everything from the key event's task. ActualDuration is never assigned here, so it
        /// stays 0 and HasActualStart stays false. The split is therefore computed against
        /// remaining duration alone.
        /// </summary>
        public ScheduleRiskNetworkTask(KeyEventActivity ke, MSP.Application prjApp) : base(ke.MSPTask, ke.UniqueID)
        {

            IsMilestone = ke.MSPTask.Milestone;
            TaskCalendar = MSPTask.TaskCalendar();
            OriginalStart = MSPTask.ScheduledStart;
            CurrentStart = OriginalStart;
            CurrentFinish = OriginalFinish;
            OriginalRemainingDuration = MSPTask.RemainingDuration;
            CurrentRemainingDuration = OriginalRemainingDuration;
            FixedSplitDuration = GetSplitDuration(prjApp);
            if (FixedSplitDuration > 0)
            {
                IsSplit = true;
            }
            IsKeyEvent = true;
        }

        /// <summary>
        /// Derives split time as the calendar working span from OriginalStart to OriginalFinish
        /// minus the actual and remaining durations. For example, a span of 4800 with actual 960
        /// and remaining 2400 leaves 1440.
        /// </summary>
        private int GetSplitDuration(MSP.Application prjApp)
        {

            // A zero-length span means no split, and the calendar call is skipped.
            if (OriginalStart == OriginalFinish)
            {
                return 0;
            }

            //Calendar Duration
            int netDuration = prjApp.DateDifference(OriginalStart, OriginalFinish, TaskCalendar);

            //Deduct Actual Duration and Remaining Duration
            int assignedSplitDuration = netDuration - (ActualDuration + OriginalRemainingDuration);

            // Clamps a negative result to 0 so a span shorter than the recorded work never yields
            // a negative split.
            if (assignedSplitDuration < 0)
            {
                return 0;
            }
            return assignedSplitDuration;
        }

        private void SetConstraintDetails()
        {
            if (_constraintDetailsSet)
            {
                return;
            }
            // The constraint is read from the task once. The date is fetched only for types other
            // than ASAP and ALAP, so for those two it stays null.
            _constraintType = (MSP.PjConstraint)MSPTask.ConstraintType;
            if (_constraintType != MSP.PjConstraint.pjASAP && _constraintType != MSP.PjConstraint.pjALAP)
            {
                _constraintDate = MSPTask.ConstraintDate;
            }
            _constraintDetailsSet = true;
        }

        /// <summary>
        /// Both getters trigger the single lazy read, so whichever is accessed first loads the type
        /// and date together.
        /// </summary>
        private MSP.PjConstraint GetConstraintType()
        {
            if (_constraintDetailsSet)
            {
                return _constraintType;
            }
            SetConstraintDetails();
            return _constraintType;
        }

        private DateTime? GetConstraintDate()
        {
            if (_constraintDetailsSet)
            {
                return _constraintDate;
            }
            SetConstraintDetails();
            return _constraintDate;
        }

        /// <summary>
        /// A task without uncertainty details counts as having none. Otherwise the details decide
        /// validity for the given analysis type.
        /// </summary>
        public bool GetHasDurationUncertainty(RiskAssessmentType analysisType)
        {
            if (DurationUncertaintyDetails == null)
            {
                return false;
            }
            return DurationUncertaintyDetails.IsValid(analysisType);
        }
        /// <summary>
        /// Same rule as above, applied to risk or opportunity details.
        /// </summary>
        public bool GetIsRiskOrOpportunity(RiskAssessmentType analysisType)
        {
            if (RiskOrOpportunityDetails == null)
            {
                return false;
            }
            return RiskOrOpportunityDetails.IsValid(analysisType);
        }

        /// <summary>
        /// Caches the task's actual-start answer after the first call, using _actualStartAlreadySet
        /// as the flag.
        /// </summary>
        private bool GetHasActualStart()
        {
            if (_actualStartAlreadySet)
            {
                return _hasActualStart;
            }
            _hasActualStart = MSPTask.HasActualStart();
            _actualStartAlreadySet = true;
            return _hasActualStart;
        }

        private int GetRemainingDurationDelta()
        {
            // Positive when the current remaining duration is longer than at load. For example,
            // 3000 against 2400 gives 600.
            return CurrentRemainingDuration - OriginalRemainingDuration;
        }

        /// <summary>
        /// Restores the three mutable values to their load-time originals. Durations, constraints,
        /// uncertainty details and dependencies are left untouched.
        /// </summary>
        public void Reset()
        {
            CurrentRemainingDuration = OriginalRemainingDuration;
            CurrentFinish = OriginalFinish;
            CurrentStart = OriginalStart;
        }

        #region Overrides

        public override string ToString()
        {
            // Falls back to the bare unique ID when there is no underlying task to take a name
            // from.
            if (MSPTask == null)
            {

                return UniqueID.ToString();
            }
            return $"{UniqueID} - {MSPTask.Name}";
        }
        #endregion

    }
    /// <summary>
    /// A directed link from From to To, used in the BackwardDependencies and ForwardDependencies
    /// dictionaries of ScheduleRiskNetworkTask.
    /// </summary>
    public class ScheduleRiskNetworkDependency
    {

        public ScheduleRiskNetworkTask From { get; }
        public ScheduleRiskNetworkTask To { get; }
        public MSP.PjTaskLinkType LinkType { get; }
        public int Lag { get; }
        public MSP.PjFormatUnit LagType { get; }
        public bool LagIsElapsed { get; }
        public ScheduleRiskNetworkDependency(ScheduleRiskNetworkTask from, ScheduleRiskNetworkTask to, MSP.TaskDependency dep)
        {
            From = from;
            To = to;
            LinkType = dep.Type;
            Lag = dep.Lag;
            LagType = dep.LagType;
            // The elapsed flag is computed once from the lag unit, so later readers need not
            // re-check the format.
            LagIsElapsed = MSPDurationUtilities.IsDurationFormatElapsed(LagType);
        }
        /// <summary>
        /// Builds a link from explicit values instead of a Project dependency; the elapsed flag is
        /// derived the same way.
        /// </summary>
        public ScheduleRiskNetworkDependency(ScheduleRiskNetworkTask from, ScheduleRiskNetworkTask to, MSP.PjTaskLinkType linkType, int lag, MSP.PjFormatUnit lagType)
        {
            From = from;
            To = to;
            LinkType = linkType;
            Lag = lag;
            LagType = lagType;
            LagIsElapsed = MSPDurationUtilities.IsDurationFormatElapsed(LagType);
        }

        #region Overrides
        public override string ToString()
        {
            // Uses each task's ToString, so the output shows an ID and, when present, a task name
            // on each side.
            return From.ToString() + " - TO - " + To.ToString();
        }
        #endregion
    }

}
