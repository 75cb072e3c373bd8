/*
 * Takes a one-time snapshot of a Microsoft Project interop task into a plain object whose
 * properties only this class can set. The constructor that takes a task stores it in SourceObject
 * and then hands it to CreateFromSource2. That method reads the task's properties one by one and
 * writes each value into the matching property here. A null task leaves every property at its
 * default. Numbers, flags, strings and enum values are fixed once construction finishes. The
 * interop-typed properties keep references to the objects the task returned rather than copies of
 * their contents.
 */
namespace MSProjectUtilities.Proxies
{
    /// <summary>
    /// Every property has a private setter, so code outside this class cannot change a value after
    /// construction. Adding a field takes two edits: a property declaration below and one
    /// assignment line in CreateFromSource2. Leaving out the assignment does not fail at compile
    /// time; the property just stays at its default.
    /// </summary>
    public class ReadOnlyTask : MSProjectProxyBase
    {
        /// <summary>
        /// Performs no copy, so every property keeps its type default: null for strings,
        /// object-typed and interop-typed members, zero for numbers, false for flags,
        /// DateTime.MinValue for the DateTime members, and the zero member for enums. Because the
        /// setters are private, callers cannot fill the values in afterwards through normal
        /// property assignment.
        /// </summary>
        public ReadOnlyTask() { }

        /// <summary>
        /// Builds the snapshot from a live interop task. If a property getter on the task throws
        /// partway through, the exception leaves this constructor and the caller receives no
        /// instance. A null task does not throw here; it produces an instance with default values.
        /// </summary>
        public ReadOnlyTask(Microsoft.Office.Interop.MSProject.Task source)
        {
            // Stored before the copy, and stored even when source is null. CreateFromSource2 never
            // reads SourceObject, so swapping these two lines would not change any copied value.
            SourceObject = source;
            // The task is passed explicitly rather than read back from SourceObject, so the copy
            // works from exactly the reference this constructor received.
            CreateFromSource2(source);
        }

        /// <summary>
        /// Copies task values into this object's properties with straight assignments and no other
        /// logic. The only conversion is the explicit enum cast for ConstraintType. No assignment
        /// reads another property of this class, so each line is independent of the others. The
        /// values are read one after another in the order written here. A snapshot is therefore
        /// consistent only if nothing changes the task while this method runs. Each read is a
        /// separate call on the interop object, so the cost of construction grows with the number
        /// of lines.
        /// </summary>
        private void CreateFromSource2(Microsoft.Office.Interop.MSProject.Task source)
        {
            // The null guard makes a null task produce a default-valued instance instead of a
            // NullReferenceException on the first read. No partial state is possible in that case,
            // because nothing has been assigned yet.
            if (source == null) return;

            // The work and cost figures are stored as double, exactly as the task returns them. No
            // rounding or unit conversion happens here, so any interpretation of units belongs to
            // the caller.
            Work = source.Work;
            BaselineWork = source.BaselineWork;
            ActualWork = source.ActualWork;
            WorkVariance = source.WorkVariance;
            RemainingWork = source.RemainingWork;
            Cost = source.Cost;
            BaselineCost = source.BaselineCost;
            ActualCost = source.ActualCost;
            FixedCost = source.FixedCost;
            CostVariance = source.CostVariance;
            RemainingCost = source.RemainingCost;
            // These three values are copied as-is alongside the other cost figures; nothing here
            // recomputes them from the work or cost values above.
            BCWP = source.BCWP;
            BCWS = source.BCWS;
            SV = source.SV;
            // The string values are kept as returned. Callers should be ready for null or empty
            // text; the copy neither trims nor substitutes anything.
            Name = source.Name;
            Notes = source.Notes;
            WBS = source.WBS;
            // This is the only assignment with an explicit cast. It converts the task's value into
            // the PjConstraint enum type that the ConstraintType property declares. If the runtime
            // value cannot be converted, the cast throws and construction fails at this line.
            ConstraintType = (Microsoft.Office.Interop.MSProject.PjConstraint)source.ConstraintType;
            // ConstraintDate is typed object, so whatever value the task returns is stored without
            // conversion. A reader must check its runtime type before using it as a DateTime.
            ConstraintDate = source.ConstraintDate;
            // These flags and integers are copied one by one. ID and UniqueID, further down, are
            // separate values, and nothing here checks or relates them.
            Critical = source.Critical;
            LevelingDelay = source.LevelingDelay;
            FreeSlack = source.FreeSlack;
            TotalSlack = source.TotalSlack;
            ID = source.ID;
            Milestone = source.Milestone;
            Priority = source.Priority;
            Subproject = source.Subproject;
            // Every duration and variance in this group is stored as int. Any fractional part in
            // the task's value would have to convert to int at assignment.
            BaselineDuration = source.BaselineDuration;
            ActualDuration = source.ActualDuration;
            Duration = source.Duration;
            DurationVariance = source.DurationVariance;
            RemainingDuration = source.RemainingDuration;
            // The two percentages are kept as double, so a caller should not assume whole numbers
            // even when the task displays them that way.
            PercentComplete = source.PercentComplete;
            PercentWorkComplete = source.PercentWorkComplete;
            FixedDuration = source.FixedDuration;
            // Start and Finish are object-typed, unlike EarlyStart through LateFinish, which are
            // DateTime. A reader needs a type check for the first pair but can use the second pair
            // directly.
            Start = source.Start;
            Finish = source.Finish;
            // These four are assigned into DateTime properties. When the instance was built
            // without a source, they read as DateTime.MinValue rather than null.
            EarlyStart = source.EarlyStart;
            EarlyFinish = source.EarlyFinish;
            LateStart = source.LateStart;
            LateFinish = source.LateFinish;
            // The actual and baseline dates are object-typed. A non-date value from the task is
            // therefore stored as-is rather than rejected.
            ActualStart = source.ActualStart;
            ActualFinish = source.ActualFinish;
            BaselineStart = source.BaselineStart;
            BaselineFinish = source.BaselineFinish;
            // These variances are int values copied directly; they are not computed from the
            // Start, Finish or Baseline values captured above.
            StartVariance = source.StartVariance;
            FinishVariance = source.FinishVariance;
            // For slots 1 through 5 the text, start and finish values are read in interleaved
            // triples. Slots 6 through 10 of Start and Finish are read much later. Only the read
            // order differs; every slot ends up in its own property either way.
            Text1 = source.Text1;
            Start1 = source.Start1;
            Finish1 = source.Finish1;
            Text2 = source.Text2;
            Start2 = source.Start2;
            Finish2 = source.Finish2;
            Text3 = source.Text3;
            Start3 = source.Start3;
            Finish3 = source.Finish3;
            Text4 = source.Text4;
            Start4 = source.Start4;
            Finish4 = source.Finish4;
            Text5 = source.Text5;
            Start5 = source.Start5;
            Finish5 = source.Finish5;
            // Text6 through Text10 have no start or finish partners in this group.
            Text6 = source.Text6;
            Text7 = source.Text7;
            Text8 = source.Text8;
            Text9 = source.Text9;
            Text10 = source.Text10;
            // Marked and Flag1 through Flag10 are plain bools. Flag11 to Flag20 are copied in a
            // later block, in the same way.
            Marked = source.Marked;
            Flag1 = source.Flag1;
            Flag2 = source.Flag2;
            Flag3 = source.Flag3;
            Flag4 = source.Flag4;
            Flag5 = source.Flag5;
            Flag6 = source.Flag6;
            Flag7 = source.Flag7;
            Flag8 = source.Flag8;
            Flag9 = source.Flag9;
            Flag10 = source.Flag10;
            // Rollup and CV are copied here, in the middle of the custom fields, because the
            // assignments follow a fixed listing order rather than being grouped by meaning.
            Rollup = source.Rollup;
            CV = source.CV;
            // Project is kept as a string, not an interop project reference, so it carries only
            // the text value the task returned.
            Project = source.Project;
            // OutlineLevel is the one short in this block. Code that compares it against int
            // values gets an implicit widening, with no loss.
            OutlineLevel = source.OutlineLevel;
            UniqueID = source.UniqueID;
            // Number1 to Number5 are copied here, and Number6 to Number20 later. All are double.
            Number1 = source.Number1;
            Number2 = source.Number2;
            Number3 = source.Number3;
            Number4 = source.Number4;
            Number5 = source.Number5;
            // Summary and Created are unrelated values copied back to back; Created goes into a
            // DateTime property.
            Summary = source.Summary;
            Created = source.Created;
            // The predecessor and successor lists are kept as the task's own strings. Nothing here
            // parses them, and they are separate from the Tasks collections copied at
            // PredecessorTasks and SuccessorTasks.
            UniqueIDPredecessors = source.UniqueIDPredecessors;
            UniqueIDSuccessors = source.UniqueIDSuccessors;
            // Objects is an int and LinkedFields a bool. Both are copied directly, with no further
            // use in this class.
            Objects = source.Objects;
            LinkedFields = source.LinkedFields;
            // Resume and Stop go into object-typed properties. As with the other object members, a
            // reader must check the runtime type before using them.
            Resume = source.Resume;
            Stop = source.Stop;
            // OutlineNumber is text, so it holds the task's dotted outline form as a string, not a
            // parsed number.
            OutlineNumber = source.OutlineNumber;
            // Only Duration1 to Duration3 and Cost1 to Cost3 are read here. The remaining numbered
            // duration and cost fields come later in the method.
            Duration1 = source.Duration1;
            Duration2 = source.Duration2;
            Duration3 = source.Duration3;
            Cost1 = source.Cost1;
            Cost2 = source.Cost2;
            Cost3 = source.Cost3;
            // These three flags and the two strings after them are copied one by one.
            HideBar = source.HideBar;
            Confirmed = source.Confirmed;
            UpdateNeeded = source.UpdateNeeded;
            Contact = source.Contact;
            ResourceGroup = source.ResourceGroup;
            // ACWP is read here, separately from BCWP and BCWS near the top. No relationship
            // between them is enforced.
            ACWP = source.ACWP;
            // Type, FixedCostAccrual, Status, EarnedValueMethod, StartDriver and the accrual
            // fields are assigned without a cast. Only ConstraintType needs one.
            Type = source.Type;
            Recurring = source.Recurring;
            EffortDriven = source.EffortDriven;
            // These collections are interop objects. The properties hold references to them, not
            // copies of their items, so iterating them later is a call into the interop layer
            // rather than a read of frozen data.
            OutlineChildren = source.OutlineChildren;
            PredecessorTasks = source.PredecessorTasks;
            SuccessorTasks = source.SuccessorTasks;
            // The overtime and regular figures are copied as doubles, separately from the main
            // work and cost values. No sum is checked here.
            OvertimeWork = source.OvertimeWork;
            ActualOvertimeWork = source.ActualOvertimeWork;
            RemainingOvertimeWork = source.RemainingOvertimeWork;
            RegularWork = source.RegularWork;
            OvertimeCost = source.OvertimeCost;
            ActualOvertimeCost = source.ActualOvertimeCost;
            RemainingOvertimeCost = source.RemainingOvertimeCost;
            // FixedCostAccrual is stored as the PjAccrueAt enum. The ten baseline variants copied
            // further down use the same type.
            FixedCostAccrual = source.FixedCostAccrual;
            // Assignments is held as an interop collection reference, like OutlineChildren above.
            Assignments = source.Assignments;
            // All five hyperlink strings, including HyperlinkScreenTip further down, are copied
            // independently. None is derived from another.
            Hyperlink = source.Hyperlink;
            HyperlinkAddress = source.HyperlinkAddress;
            HyperlinkSubAddress = source.HyperlinkSubAddress;
            HyperlinkHREF = source.HyperlinkHREF;
            Overallocated = source.Overallocated;
            // SplitParts and OutlineParent are interop references. OutlineParent is a Task object,
            // not a ReadOnlyTask, so reaching it leads back to live interop data.
            SplitParts = source.SplitParts;
            ExternalTask = source.ExternalTask;
            OutlineParent = source.OutlineParent;
            // Resources is an interop collection reference. The resource name and initial strings,
            // copied later, are separate text values.
            Resources = source.Resources;
            // These five flags are plain bool copies.
            SubProjectReadOnly = source.SubProjectReadOnly;
            ResponsePending = source.ResponsePending;
            TeamStatusPending = source.TeamStatusPending;
            LevelingCanSplit = source.LevelingCanSplit;
            LevelIndividualAssignments = source.LevelIndividualAssignments;
            // Cost4 through Cost10 complete the numbered cost fields started at Cost1 to Cost3.
            Cost4 = source.Cost4;
            Cost5 = source.Cost5;
            Cost6 = source.Cost6;
            Cost7 = source.Cost7;
            Cost8 = source.Cost8;
            Cost9 = source.Cost9;
            Cost10 = source.Cost10;
            // Date1 through Date10 are object-typed, so each may hold whatever value type the task
            // returned for that field.
            Date1 = source.Date1;
            Date2 = source.Date2;
            Date3 = source.Date3;
            Date4 = source.Date4;
            Date5 = source.Date5;
            Date6 = source.Date6;
            Date7 = source.Date7;
            Date8 = source.Date8;
            Date9 = source.Date9;
            Date10 = source.Date10;
            // Duration4 through Duration10 are int, like Duration1 to Duration3.
            Duration4 = source.Duration4;
            Duration5 = source.Duration5;
            Duration6 = source.Duration6;
            Duration7 = source.Duration7;
            Duration8 = source.Duration8;
            Duration9 = source.Duration9;
            Duration10 = source.Duration10;
            // Slots 6 through 10 of Start and Finish are read in pairs. Their matching Text6 to
            // Text10 were already copied earlier.
            Start6 = source.Start6;
            Finish6 = source.Finish6;
            Start7 = source.Start7;
            Finish7 = source.Finish7;
            Start8 = source.Start8;
            Finish8 = source.Finish8;
            Start9 = source.Start9;
            Finish9 = source.Finish9;
            Start10 = source.Start10;
            Finish10 = source.Finish10;
            // Flag11 through Flag20 follow the same plain bool copy as the first ten flags.
            Flag11 = source.Flag11;
            Flag12 = source.Flag12;
            Flag13 = source.Flag13;
            Flag14 = source.Flag14;
            Flag15 = source.Flag15;
            Flag16 = source.Flag16;
            Flag17 = source.Flag17;
            Flag18 = source.Flag18;
            Flag19 = source.Flag19;
            Flag20 = source.Flag20;
            // Number6 through Number20 are doubles, continuing the numbered series begun at
            // Number1.
            Number6 = source.Number6;
            Number7 = source.Number7;
            Number8 = source.Number8;
            Number9 = source.Number9;
            Number10 = source.Number10;
            Number11 = source.Number11;
            Number12 = source.Number12;
            Number13 = source.Number13;
            Number14 = source.Number14;
            Number15 = source.Number15;
            Number16 = source.Number16;
            Number17 = source.Number17;
            Number18 = source.Number18;
            Number19 = source.Number19;
            Number20 = source.Number20;
            // Text11 through Text30 extend the text series. All are strings, with no default
            // substituted for null.
            Text11 = source.Text11;
            Text12 = source.Text12;
            Text13 = source.Text13;
            Text14 = source.Text14;
            Text15 = source.Text15;
            Text16 = source.Text16;
            Text17 = source.Text17;
            Text18 = source.Text18;
            Text19 = source.Text19;
            Text20 = source.Text20;
            Text21 = source.Text21;
            Text22 = source.Text22;
            Text23 = source.Text23;
            Text24 = source.Text24;
            Text25 = source.Text25;
            Text26 = source.Text26;
            Text27 = source.Text27;
            Text28 = source.Text28;
            Text29 = source.Text29;
            Text30 = source.Text30;
            // ResourcePhonetics and the two Preleveled values are copied here. The Preleveled pair
            // goes into object-typed properties.
            ResourcePhonetics = source.ResourcePhonetics;
            PreleveledStart = source.PreleveledStart;
            PreleveledFinish = source.PreleveledFinish;
            // These four are text forms of the task's links and resources, separate from the
            // interop collections copied earlier.
            Predecessors = source.Predecessors;
            Successors = source.Successors;
            ResourceNames = source.ResourceNames;
            ResourceInitials = source.ResourceInitials;
            // Estimated and IgnoreResourceCalendar are bools. Calendar is a string, while
            // CalendarObject at the end of the method holds the interop Calendar object.
            Estimated = source.Estimated;
            IgnoreResourceCalendar = source.IgnoreResourceCalendar;
            Calendar = source.Calendar;
            // Each DurationNEstimated flag is copied independently of its matching DurationN
            // value; nothing checks that the pairs agree.
            Duration1Estimated = source.Duration1Estimated;
            Duration2Estimated = source.Duration2Estimated;
            Duration3Estimated = source.Duration3Estimated;
            Duration4Estimated = source.Duration4Estimated;
            Duration5Estimated = source.Duration5Estimated;
            Duration6Estimated = source.Duration6Estimated;
            Duration7Estimated = source.Duration7Estimated;
            Duration8Estimated = source.Duration8Estimated;
            Duration9Estimated = source.Duration9Estimated;
            Duration10Estimated = source.Duration10Estimated;
            // BaselineDurationEstimated is the baseline counterpart of the flags just above.
            // Baseline1 to Baseline10 have their own flags later.
            BaselineDurationEstimated = source.BaselineDurationEstimated;
            // OutlineCode1 through OutlineCode10 are stored as raw strings. No hierarchy or lookup
            // is resolved here.
            OutlineCode1 = source.OutlineCode1;
            OutlineCode2 = source.OutlineCode2;
            OutlineCode3 = source.OutlineCode3;
            OutlineCode4 = source.OutlineCode4;
            OutlineCode5 = source.OutlineCode5;
            OutlineCode6 = source.OutlineCode6;
            OutlineCode7 = source.OutlineCode7;
            OutlineCode8 = source.OutlineCode8;
            OutlineCode9 = source.OutlineCode9;
            OutlineCode10 = source.OutlineCode10;
            // Deadline goes into an object-typed property. StartSlack and FinishSlack go into int
            // properties.
            Deadline = source.Deadline;
            StartSlack = source.StartSlack;
            FinishSlack = source.FinishSlack;
            // VAC is read here, apart from the other earned-value figures. TaskDependencies is
            // kept as an interop collection reference.
            VAC = source.VAC;
            TaskDependencies = source.TaskDependencies;
            // The WBS link strings are copied as text, separate from the Predecessors and
            // Successors strings above.
            WBSPredecessors = source.WBSPredecessors;
            WBSSuccessors = source.WBSSuccessors;
            HyperlinkScreenTip = source.HyperlinkScreenTip;
            // Each numbered baseline contributes five values in the same order: start, finish,
            // cost, work and duration. Baselines 1 to 5 are read here, and 6 to 10 after the index
            // figures below. Start and finish are object-typed, cost and work are double, and
            // duration is int.
            Baseline1Start = source.Baseline1Start;
            Baseline1Finish = source.Baseline1Finish;
            Baseline1Cost = source.Baseline1Cost;
            Baseline1Work = source.Baseline1Work;
            Baseline1Duration = source.Baseline1Duration;
            Baseline2Start = source.Baseline2Start;
            Baseline2Finish = source.Baseline2Finish;
            Baseline2Cost = source.Baseline2Cost;
            Baseline2Work = source.Baseline2Work;
            Baseline2Duration = source.Baseline2Duration;
            Baseline3Start = source.Baseline3Start;
            Baseline3Finish = source.Baseline3Finish;
            Baseline3Cost = source.Baseline3Cost;
            Baseline3Work = source.Baseline3Work;
            Baseline3Duration = source.Baseline3Duration;
            Baseline4Start = source.Baseline4Start;
            Baseline4Finish = source.Baseline4Finish;
            Baseline4Cost = source.Baseline4Cost;
            Baseline4Work = source.Baseline4Work;
            Baseline4Duration = source.Baseline4Duration;
            Baseline5Start = source.Baseline5Start;
            Baseline5Finish = source.Baseline5Finish;
            Baseline5Cost = source.Baseline5Cost;
            Baseline5Work = source.Baseline5Work;
            Baseline5Duration = source.Baseline5Duration;
            // These index and percentage figures are copied as doubles, exactly as returned. This
            // class performs no division, so a zero denominator has no effect here.
            CPI = source.CPI;
            SPI = source.SPI;
            CVPercent = source.CVPercent;
            SVPercent = source.SVPercent;
            EAC = source.EAC;
            TCPI = source.TCPI;
            // Status is stored as the PjStatusType enum without a cast.
            Status = source.Status;
            // Baselines 6 to 10 repeat the five-value pattern used for baselines 1 to 5.
            Baseline6Start = source.Baseline6Start;
            Baseline6Finish = source.Baseline6Finish;
            Baseline6Cost = source.Baseline6Cost;
            Baseline6Work = source.Baseline6Work;
            Baseline6Duration = source.Baseline6Duration;
            Baseline7Start = source.Baseline7Start;
            Baseline7Finish = source.Baseline7Finish;
            Baseline7Cost = source.Baseline7Cost;
            Baseline7Work = source.Baseline7Work;
            Baseline7Duration = source.Baseline7Duration;
            Baseline8Start = source.Baseline8Start;
            Baseline8Finish = source.Baseline8Finish;
            Baseline8Cost = source.Baseline8Cost;
            Baseline8Work = source.Baseline8Work;
            Baseline8Duration = source.Baseline8Duration;
            Baseline9Start = source.Baseline9Start;
            Baseline9Finish = source.Baseline9Finish;
            Baseline9Cost = source.Baseline9Cost;
            Baseline9Work = source.Baseline9Work;
            Baseline9Duration = source.Baseline9Duration;
            Baseline10Start = source.Baseline10Start;
            Baseline10Finish = source.Baseline10Finish;
            Baseline10Cost = source.Baseline10Cost;
            Baseline10Work = source.Baseline10Work;
            Baseline10Duration = source.Baseline10Duration;
            // The ten baseline duration-estimated flags are copied as a block, apart from the
            // baseline durations they accompany.
            Baseline1DurationEstimated = source.Baseline1DurationEstimated;
            Baseline2DurationEstimated = source.Baseline2DurationEstimated;
            Baseline3DurationEstimated = source.Baseline3DurationEstimated;
            Baseline4DurationEstimated = source.Baseline4DurationEstimated;
            Baseline5DurationEstimated = source.Baseline5DurationEstimated;
            Baseline6DurationEstimated = source.Baseline6DurationEstimated;
            Baseline7DurationEstimated = source.Baseline7DurationEstimated;
            Baseline8DurationEstimated = source.Baseline8DurationEstimated;
            Baseline9DurationEstimated = source.Baseline9DurationEstimated;
            Baseline10DurationEstimated = source.Baseline10DurationEstimated;
            // PhysicalPercentComplete is a double, like the other percentages. EarnedValueMethod
            // is stored as the PjEarnedValueMethod enum.
            PhysicalPercentComplete = source.PhysicalPercentComplete;
            EarnedValueMethod = source.EarnedValueMethod;
            // BaselineFixedCost and its ten numbered variants are doubles, copied independently of
            // the baseline cost values above.
            BaselineFixedCost = source.BaselineFixedCost;
            Baseline1FixedCost = source.Baseline1FixedCost;
            Baseline2FixedCost = source.Baseline2FixedCost;
            Baseline3FixedCost = source.Baseline3FixedCost;
            Baseline4FixedCost = source.Baseline4FixedCost;
            Baseline5FixedCost = source.Baseline5FixedCost;
            Baseline6FixedCost = source.Baseline6FixedCost;
            Baseline7FixedCost = source.Baseline7FixedCost;
            Baseline8FixedCost = source.Baseline8FixedCost;
            Baseline9FixedCost = source.Baseline9FixedCost;
            Baseline10FixedCost = source.Baseline10FixedCost;
            // The three identifiers are stored as strings, not parsed into System.Guid. Any
            // comparison between them is a string comparison, so it depends on their exact text
            // form.
            Guid = source.Guid;
            CalendarGuid = source.CalendarGuid;
            DeliverableGuid = source.DeliverableGuid;
            // DeliverableType is a short. The deliverable start and finish are object-typed.
            DeliverableType = source.DeliverableType;
            DeliverableStart = source.DeliverableStart;
            DeliverableFinish = source.DeliverableFinish;
            // IsPublished, StatusManagerName and ErrorMessage are plain copies. Nothing in this
            // class acts on ErrorMessage.
            IsPublished = source.IsPublished;
            StatusManagerName = source.StatusManagerName;
            ErrorMessage = source.ErrorMessage;
            // For the unnumbered baseline and each numbered baseline, three values are read in
            // order: fixed cost accrual as a PjAccrueAt enum, then deliverable start and finish as
            // objects.
            BaselineFixedCostAccrual = source.BaselineFixedCostAccrual;
            BaselineDeliverableStart = source.BaselineDeliverableStart;
            BaselineDeliverableFinish = source.BaselineDeliverableFinish;
            Baseline1FixedCostAccrual = source.Baseline1FixedCostAccrual;
            Baseline1DeliverableStart = source.Baseline1DeliverableStart;
            Baseline1DeliverableFinish = source.Baseline1DeliverableFinish;
            Baseline2FixedCostAccrual = source.Baseline2FixedCostAccrual;
            Baseline2DeliverableStart = source.Baseline2DeliverableStart;
            Baseline2DeliverableFinish = source.Baseline2DeliverableFinish;
            Baseline3FixedCostAccrual = source.Baseline3FixedCostAccrual;
            Baseline3DeliverableStart = source.Baseline3DeliverableStart;
            Baseline3DeliverableFinish = source.Baseline3DeliverableFinish;
            Baseline4FixedCostAccrual = source.Baseline4FixedCostAccrual;
            Baseline4DeliverableStart = source.Baseline4DeliverableStart;
            Baseline4DeliverableFinish = source.Baseline4DeliverableFinish;
            Baseline5FixedCostAccrual = source.Baseline5FixedCostAccrual;
            Baseline5DeliverableStart = source.Baseline5DeliverableStart;
            Baseline5DeliverableFinish = source.Baseline5DeliverableFinish;
            Baseline6FixedCostAccrual = source.Baseline6FixedCostAccrual;
            Baseline6DeliverableStart = source.Baseline6DeliverableStart;
            Baseline6DeliverableFinish = source.Baseline6DeliverableFinish;
            Baseline7FixedCostAccrual = source.Baseline7FixedCostAccrual;
            Baseline7DeliverableStart = source.Baseline7DeliverableStart;
            Baseline7DeliverableFinish = source.Baseline7DeliverableFinish;
            Baseline8FixedCostAccrual = source.Baseline8FixedCostAccrual;
            Baseline8DeliverableStart = source.Baseline8DeliverableStart;
            Baseline8DeliverableFinish = source.Baseline8DeliverableFinish;
            Baseline9FixedCostAccrual = source.Baseline9FixedCostAccrual;
            Baseline9DeliverableStart = source.Baseline9DeliverableStart;
            Baseline9DeliverableFinish = source.Baseline9DeliverableFinish;
            Baseline10FixedCostAccrual = source.Baseline10FixedCostAccrual;
            Baseline10DeliverableStart = source.Baseline10DeliverableStart;
            Baseline10DeliverableFinish = source.Baseline10DeliverableFinish;
            // RecalcFlags is stored as a bare int. This class decodes none of its bits.
            RecalcFlags = source.RecalcFlags;
            // StartDriver is an interop object reference, so its contents are not captured at
            // construction.
            StartDriver = source.StartDriver;
            DeliverableName = source.DeliverableName;
            // These state flags are plain bools copied at construction. Later changes on the task
            // do not update them.
            Active = source.Active;
            Manual = source.Manual;
            Placeholder = source.Placeholder;
            Warning = source.Warning;
            // The three validity flags are copied independently of the Start, Finish and Duration
            // values captured earlier.
            IsStartValid = source.IsStartValid;
            IsFinishValid = source.IsFinishValid;
            IsDurationValid = source.IsDurationValid;
            IgnoreWarnings = source.IgnoreWarnings;
            // CalendarObject holds the interop Calendar reference. The three scheduled values go
            // into DateTime and int properties, so when there is no source they read as
            // DateTime.MinValue and zero.
            CalendarObject = source.CalendarObject;
            ScheduledStart = source.ScheduledStart;
            ScheduledFinish = source.ScheduledFinish;
            ScheduledDuration = source.ScheduledDuration;
        }

        /// <summary>
        /// Each property mirrors one task value and is written only by CreateFromSource2. The type
        /// of each declaration sets the conversion its assignment must go through, so changing a
        /// type here changes what happens when the copy runs.
        /// </summary>
        public double Work { get; private set; }
        public double BaselineWork { get; private set; }
        public double ActualWork { get; private set; }
        public double WorkVariance { get; private set; }
        public double RemainingWork { get; private set; }
        public double Cost { get; private set; }
        public double BaselineCost { get; private set; }
        public double ActualCost { get; private set; }
        public double FixedCost { get; private set; }
        public double CostVariance { get; private set; }
        public double RemainingCost { get; private set; }
        public double BCWP { get; private set; }
        public double BCWS { get; private set; }
        public double SV { get; private set; }
        /// <summary>
        /// The string properties keep null when the task returns null and also when the instance
        /// was built without a source.
        /// </summary>
        public string Name { get; private set; }
        public string Notes { get; private set; }
        public string WBS { get; private set; }
        /// <summary>
        /// This enum type is the target of the only explicit cast in CreateFromSource2.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.PjConstraint ConstraintType { get; private set; }
        /// <summary>
        /// Object-typed date-like members such as this one default to null, unlike the DateTime
        /// members, whose default is DateTime.MinValue.
        /// </summary>
        public object ConstraintDate { get; private set; }
        public bool Critical { get; private set; }
        public int LevelingDelay { get; private set; }
        public int FreeSlack { get; private set; }
        public int TotalSlack { get; private set; }
        public int ID { get; private set; }
        public bool Milestone { get; private set; }
        public int Priority { get; private set; }
        public string Subproject { get; private set; }
        public int BaselineDuration { get; private set; }
        public int ActualDuration { get; private set; }
        public int Duration { get; private set; }
        public int DurationVariance { get; private set; }
        public int RemainingDuration { get; private set; }
        public double PercentComplete { get; private set; }
        public double PercentWorkComplete { get; private set; }
        public bool FixedDuration { get; private set; }
        /// <summary>
        /// Start and Finish are object rather than DateTime. A caller converting them should handle
        /// values that are not DateTime.
        /// </summary>
        public object Start { get; private set; }
        public object Finish { get; private set; }
        /// <summary>
        /// These four DateTime members cannot hold null. An instance built with no source returns
        /// DateTime.MinValue here.
        /// </summary>
        public System.DateTime EarlyStart { get; private set; }
        public System.DateTime EarlyFinish { get; private set; }
        public System.DateTime LateStart { get; private set; }
        public System.DateTime LateFinish { get; private set; }
        public object ActualStart { get; private set; }
        public object ActualFinish { get; private set; }
        public object BaselineStart { get; private set; }
        public object BaselineFinish { get; private set; }
        public int StartVariance { get; private set; }
        public int FinishVariance { get; private set; }
        public string Text1 { get; private set; }
        public object Start1 { get; private set; }
        public object Finish1 { get; private set; }
        public string Text2 { get; private set; }
        public object Start2 { get; private set; }
        public object Finish2 { get; private set; }
        public string Text3 { get; private set; }
        public object Start3 { get; private set; }
        public object Finish3 { get; private set; }
        public string Text4 { get; private set; }
        public object Start4 { get; private set; }
        public object Finish4 { get; private set; }
        public string Text5 { get; private set; }
        public object Start5 { get; private set; }
        public object Finish5 { get; private set; }
        public string Text6 { get; private set; }
        public string Text7 { get; private set; }
        public string Text8 { get; private set; }
        public string Text9 { get; private set; }
        public string Text10 { get; private set; }
        public bool Marked { get; private set; }
        public bool Flag1 { get; private set; }
        public bool Flag2 { get; private set; }
        public bool Flag3 { get; private set; }
        public bool Flag4 { get; private set; }
        public bool Flag5 { get; private set; }
        public bool Flag6 { get; private set; }
        public bool Flag7 { get; private set; }
        public bool Flag8 { get; private set; }
        public bool Flag9 { get; private set; }
        public bool Flag10 { get; private set; }
        public bool Rollup { get; private set; }
        public double CV { get; private set; }
        public string Project { get; private set; }
        /// <summary>
        /// OutlineLevel is short, while most other counts and identifiers in this class are int.
        /// </summary>
        public short OutlineLevel { get; private set; }
        public int UniqueID { get; private set; }
        public double Number1 { get; private set; }
        public double Number2 { get; private set; }
        public double Number3 { get; private set; }
        public double Number4 { get; private set; }
        public double Number5 { get; private set; }
        public bool Summary { get; private set; }
        /// <summary>
        /// Created is DateTime, so it is never null, even when no source was given.
        /// </summary>
        public System.DateTime Created { get; private set; }
        public string UniqueIDPredecessors { get; private set; }
        public string UniqueIDSuccessors { get; private set; }
        public int Objects { get; private set; }
        public bool LinkedFields { get; private set; }
        public object Resume { get; private set; }
        public object Stop { get; private set; }
        public string OutlineNumber { get; private set; }
        public int Duration1 { get; private set; }
        public int Duration2 { get; private set; }
        public int Duration3 { get; private set; }
        public double Cost1 { get; private set; }
        public double Cost2 { get; private set; }
        public double Cost3 { get; private set; }
        public bool HideBar { get; private set; }
        public bool Confirmed { get; private set; }
        public bool UpdateNeeded { get; private set; }
        public string Contact { get; private set; }
        public string ResourceGroup { get; private set; }
        public double ACWP { get; private set; }
        /// <summary>
        /// Type stores the task's fixed-type setting as the PjTaskFixedType enum.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.PjTaskFixedType Type { get; private set; }
        public bool Recurring { get; private set; }
        public bool EffortDriven { get; private set; }
        /// <summary>
        /// These Tasks-typed members hold interop collection references. Reading them touches live
        /// data rather than the snapshot.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.Tasks OutlineChildren { get; private set; }
        public Microsoft.Office.Interop.MSProject.Tasks PredecessorTasks { get; private set; }
        public Microsoft.Office.Interop.MSProject.Tasks SuccessorTasks { get; private set; }
        public double OvertimeWork { get; private set; }
        public double ActualOvertimeWork { get; private set; }
        public double RemainingOvertimeWork { get; private set; }
        public double RegularWork { get; private set; }
        public double OvertimeCost { get; private set; }
        public double ActualOvertimeCost { get; private set; }
        public double RemainingOvertimeCost { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt FixedCostAccrual { get; private set; }
        /// <summary>
        /// Assignments is a live interop collection. The properties around it are plain copied
        /// values.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.Assignments Assignments { get; private set; }
        public string Hyperlink { get; private set; }
        public string HyperlinkAddress { get; private set; }
        public string HyperlinkSubAddress { get; private set; }
        public string HyperlinkHREF { get; private set; }
        public bool Overallocated { get; private set; }
        public Microsoft.Office.Interop.MSProject.SplitParts SplitParts { get; private set; }
        public bool ExternalTask { get; private set; }
        /// <summary>
        /// OutlineParent is an interop Task, not a ReadOnlyTask, so navigating upward leaves the
        /// snapshot.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.Task OutlineParent { get; private set; }
        public Microsoft.Office.Interop.MSProject.Resources Resources { get; private set; }
        public bool SubProjectReadOnly { get; private set; }
        public bool ResponsePending { get; private set; }
        public bool TeamStatusPending { get; private set; }
        public bool LevelingCanSplit { get; private set; }
        public bool LevelIndividualAssignments { get; private set; }
        public double Cost4 { get; private set; }
        public double Cost5 { get; private set; }
        public double Cost6 { get; private set; }
        public double Cost7 { get; private set; }
        public double Cost8 { get; private set; }
        public double Cost9 { get; private set; }
        public double Cost10 { get; private set; }
        /// <summary>
        /// Date1 to Date10 are object-typed and default to null.
        /// </summary>
        public object Date1 { get; private set; }
        public object Date2 { get; private set; }
        public object Date3 { get; private set; }
        public object Date4 { get; private set; }
        public object Date5 { get; private set; }
        public object Date6 { get; private set; }
        public object Date7 { get; private set; }
        public object Date8 { get; private set; }
        public object Date9 { get; private set; }
        public object Date10 { get; private set; }
        public int Duration4 { get; private set; }
        public int Duration5 { get; private set; }
        public int Duration6 { get; private set; }
        public int Duration7 { get; private set; }
        public int Duration8 { get; private set; }
        public int Duration9 { get; private set; }
        public int Duration10 { get; private set; }
        public object Start6 { get; private set; }
        public object Finish6 { get; private set; }
        public object Start7 { get; private set; }
        public object Finish7 { get; private set; }
        public object Start8 { get; private set; }
        public object Finish8 { get; private set; }
        public object Start9 { get; private set; }
        public object Finish9 { get; private set; }
        public object Start10 { get; private set; }
        public object Finish10 { get; private set; }
        public bool Flag11 { get; private set; }
        public bool Flag12 { get; private set; }
        public bool Flag13 { get; private set; }
        public bool Flag14 { get; private set; }
        public bool Flag15 { get; private set; }
        public bool Flag16 { get; private set; }
        public bool Flag17 { get; private set; }
        public bool Flag18 { get; private set; }
        public bool Flag19 { get; private set; }
        public bool Flag20 { get; private set; }
        public double Number6 { get; private set; }
        public double Number7 { get; private set; }
        public double Number8 { get; private set; }
        public double Number9 { get; private set; }
        public double Number10 { get; private set; }
        public double Number11 { get; private set; }
        public double Number12 { get; private set; }
        public double Number13 { get; private set; }
        public double Number14 { get; private set; }
        public double Number15 { get; private set; }
        public double Number16 { get; private set; }
        public double Number17 { get; private set; }
        public double Number18 { get; private set; }
        public double Number19 { get; private set; }
        public double Number20 { get; private set; }
        public string Text11 { get; private set; }
        public string Text12 { get; private set; }
        public string Text13 { get; private set; }
        public string Text14 { get; private set; }
        public string Text15 { get; private set; }
        public string Text16 { get; private set; }
        public string Text17 { get; private set; }
        public string Text18 { get; private set; }
        public string Text19 { get; private set; }
        public string Text20 { get; private set; }
        public string Text21 { get; private set; }
        public string Text22 { get; private set; }
        public string Text23 { get; private set; }
        public string Text24 { get; private set; }
        public string Text25 { get; private set; }
        public string Text26 { get; private set; }
        public string Text27 { get; private set; }
        public string Text28 { get; private set; }
        public string Text29 { get; private set; }
        public string Text30 { get; private set; }
        public string ResourcePhonetics { get; private set; }
        public object PreleveledStart { get; private set; }
        public object PreleveledFinish { get; private set; }
        public string Predecessors { get; private set; }
        public string Successors { get; private set; }
        public string ResourceNames { get; private set; }
        public string ResourceInitials { get; private set; }
        public bool Estimated { get; private set; }
        public bool IgnoreResourceCalendar { get; private set; }
        public string Calendar { get; private set; }
        public bool Duration1Estimated { get; private set; }
        public bool Duration2Estimated { get; private set; }
        public bool Duration3Estimated { get; private set; }
        public bool Duration4Estimated { get; private set; }
        public bool Duration5Estimated { get; private set; }
        public bool Duration6Estimated { get; private set; }
        public bool Duration7Estimated { get; private set; }
        public bool Duration8Estimated { get; private set; }
        public bool Duration9Estimated { get; private set; }
        public bool Duration10Estimated { get; private set; }
        public bool BaselineDurationEstimated { get; private set; }
        public string OutlineCode1 { get; private set; }
        public string OutlineCode2 { get; private set; }
        public string OutlineCode3 { get; private set; }
        public string OutlineCode4 { get; private set; }
        public string OutlineCode5 { get; private set; }
        public string OutlineCode6 { get; private set; }
        public string OutlineCode7 { get; private set; }
        public string OutlineCode8 { get; private set; }
        public string OutlineCode9 { get; private set; }
        public string OutlineCode10 { get; private set; }
        public object Deadline { get; private set; }
        public int StartSlack { get; private set; }
        public int FinishSlack { get; private set; }
        public double VAC { get; private set; }
        /// <summary>
        /// TaskDependencies is an interop collection reference.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.TaskDependencies TaskDependencies { get; private set; }
        public string WBSPredecessors { get; private set; }
        public string WBSSuccessors { get; private set; }
        public string HyperlinkScreenTip { get; private set; }
        public object Baseline1Start { get; private set; }
        public object Baseline1Finish { get; private set; }
        public double Baseline1Cost { get; private set; }
        public double Baseline1Work { get; private set; }
        public int Baseline1Duration { get; private set; }
        public object Baseline2Start { get; private set; }
        public object Baseline2Finish { get; private set; }
        public double Baseline2Cost { get; private set; }
        public double Baseline2Work { get; private set; }
        public int Baseline2Duration { get; private set; }
        public object Baseline3Start { get; private set; }
        public object Baseline3Finish { get; private set; }
        public double Baseline3Cost { get; private set; }
        public double Baseline3Work { get; private set; }
        public int Baseline3Duration { get; private set; }
        public object Baseline4Start { get; private set; }
        public object Baseline4Finish { get; private set; }
        public double Baseline4Cost { get; private set; }
        public double Baseline4Work { get; private set; }
        public int Baseline4Duration { get; private set; }
        public object Baseline5Start { get; private set; }
        public object Baseline5Finish { get; private set; }
        public double Baseline5Cost { get; private set; }
        public double Baseline5Work { get; private set; }
        public int Baseline5Duration { get; private set; }
        public double CPI { get; private set; }
        public double SPI { get; private set; }
        public double CVPercent { get; private set; }
        public double SVPercent { get; private set; }
        public double EAC { get; private set; }
        public double TCPI { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjStatusType Status { get; private set; }
        public object Baseline6Start { get; private set; }
        public object Baseline6Finish { get; private set; }
        public double Baseline6Cost { get; private set; }
        public double Baseline6Work { get; private set; }
        public int Baseline6Duration { get; private set; }
        public object Baseline7Start { get; private set; }
        public object Baseline7Finish { get; private set; }
        public double Baseline7Cost { get; private set; }
        public double Baseline7Work { get; private set; }
        public int Baseline7Duration { get; private set; }
        public object Baseline8Start { get; private set; }
        public object Baseline8Finish { get; private set; }
        public double Baseline8Cost { get; private set; }
        public double Baseline8Work { get; private set; }
        public int Baseline8Duration { get; private set; }
        public object Baseline9Start { get; private set; }
        public object Baseline9Finish { get; private set; }
        public double Baseline9Cost { get; private set; }
        public double Baseline9Work { get; private set; }
        public int Baseline9Duration { get; private set; }
        public object Baseline10Start { get; private set; }
        public object Baseline10Finish { get; private set; }
        public double Baseline10Cost { get; private set; }
        public double Baseline10Work { get; private set; }
        public int Baseline10Duration { get; private set; }
        public bool Baseline1DurationEstimated { get; private set; }
        public bool Baseline2DurationEstimated { get; private set; }
        public bool Baseline3DurationEstimated { get; private set; }
        public bool Baseline4DurationEstimated { get; private set; }
        public bool Baseline5DurationEstimated { get; private set; }
        public bool Baseline6DurationEstimated { get; private set; }
        public bool Baseline7DurationEstimated { get; private set; }
        public bool Baseline8DurationEstimated { get; private set; }
        public bool Baseline9DurationEstimated { get; private set; }
        public bool Baseline10DurationEstimated { get; private set; }
        public double PhysicalPercentComplete { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjEarnedValueMethod EarnedValueMethod { get; private set; }
        public double BaselineFixedCost { get; private set; }
        public double Baseline1FixedCost { get; private set; }
        public double Baseline2FixedCost { get; private set; }
        public double Baseline3FixedCost { get; private set; }
        public double Baseline4FixedCost { get; private set; }
        public double Baseline5FixedCost { get; private set; }
        public double Baseline6FixedCost { get; private set; }
        public double Baseline7FixedCost { get; private set; }
        public double Baseline8FixedCost { get; private set; }
        public double Baseline9FixedCost { get; private set; }
        public double Baseline10FixedCost { get; private set; }
        /// <summary>
        /// These identifier properties are strings and default to null when no source was given.
        /// </summary>
        public string Guid { get; private set; }
        public string CalendarGuid { get; private set; }
        public string DeliverableGuid { get; private set; }
        /// <summary>
        /// DeliverableType is short, like OutlineLevel.
        /// </summary>
        public short DeliverableType { get; private set; }
        public object DeliverableStart { get; private set; }
        public object DeliverableFinish { get; private set; }
        public bool IsPublished { get; private set; }
        public string StatusManagerName { get; private set; }
        public string ErrorMessage { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt BaselineFixedCostAccrual { get; private set; }
        public object BaselineDeliverableStart { get; private set; }
        public object BaselineDeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline1FixedCostAccrual { get; private set; }
        public object Baseline1DeliverableStart { get; private set; }
        public object Baseline1DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline2FixedCostAccrual { get; private set; }
        public object Baseline2DeliverableStart { get; private set; }
        public object Baseline2DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline3FixedCostAccrual { get; private set; }
        public object Baseline3DeliverableStart { get; private set; }
        public object Baseline3DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline4FixedCostAccrual { get; private set; }
        public object Baseline4DeliverableStart { get; private set; }
        public object Baseline4DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline5FixedCostAccrual { get; private set; }
        public object Baseline5DeliverableStart { get; private set; }
        public object Baseline5DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline6FixedCostAccrual { get; private set; }
        public object Baseline6DeliverableStart { get; private set; }
        public object Baseline6DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline7FixedCostAccrual { get; private set; }
        public object Baseline7DeliverableStart { get; private set; }
        public object Baseline7DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline8FixedCostAccrual { get; private set; }
        public object Baseline8DeliverableStart { get; private set; }
        public object Baseline8DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline9FixedCostAccrual { get; private set; }
        public object Baseline9DeliverableStart { get; private set; }
        public object Baseline9DeliverableFinish { get; private set; }
        public Microsoft.Office.Interop.MSProject.PjAccrueAt Baseline10FixedCostAccrual { get; private set; }
        public object Baseline10DeliverableStart { get; private set; }
        public object Baseline10DeliverableFinish { get; private set; }
        /// <summary>
        /// RecalcFlags is an undecoded int copied straight from the task.
        /// </summary>
        public int RecalcFlags { get; private set; }
        /// <summary>
        /// StartDriver is typed as the interop StartDriver object.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.StartDriver StartDriver { get; private set; }
        public string DeliverableName { get; private set; }
        public bool Active { get; private set; }
        public bool Manual { get; private set; }
        public bool Placeholder { get; private set; }
        public bool Warning { get; private set; }
        public bool IsStartValid { get; private set; }
        public bool IsFinishValid { get; private set; }
        public bool IsDurationValid { get; private set; }
        public bool IgnoreWarnings { get; private set; }
        /// <summary>
        /// CalendarObject is the interop Calendar, distinct from the Calendar string property.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.Calendar CalendarObject { get; private set; }
        /// <summary>
        /// The scheduled start and finish are DateTime, while ScheduledDuration is int. All three
        /// default to zero-like values when no source was given.
        /// </summary>
        public System.DateTime ScheduledStart { get; private set; }
        public System.DateTime ScheduledFinish { get; private set; }
        public int ScheduledDuration { get; private set; }
    }
}
