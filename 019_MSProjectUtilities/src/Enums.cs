/*
 * Declares the enumerations the MS Project utilities use to name built-in views, scheduling
 * constraints, dependency links, field and entity kinds, time-unit label formats, snapshot kinds
 * and date-field pairs. The file holds only declarations, with no shared state and no call order.
 * Each enum that carries the TypeConverter attribute gives every member a Description label and an
 * explicit number. Those numbers stay fixed even where members are listed out of numeric order.
 * The other enums are bare identifiers, numbered implicitly from zero unless a value is written.
 * Several enums share a numeric layout, so a value can be cast from one to another member for
 * member.
 */
using System;
using System.ComponentModel;
using System.Threading.Tasks;
using MSProject = Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;
using MSProjectUtilities.MultiProject;
using OfficeOpenXml.Attributes;

namespace MSProjectUtilities
{
    #region Entity Field Enums
    /// <summary>
    /// Values run without gaps from 0 to 23 in declaration order, so GanttChart is both the first
    /// member and default(MSPBuiltInView). A DescriptionAttribute reader gets the label, e.g.
    /// "Gantt with Timeline" for value 8.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPBuiltInView
    {
        #region MS Project 2013 Enum Body
        [Description("Gantt Chart")]
        GanttChart = 0,
        [Description("Bar Rollup")]
        BarRollup = 1,
        [Description("Detail Gantt")]
        DetailGantt = 2,
        [Description("Leveling Gantt")]
        LevelingGantt = 3,
        [Description("Milestone Date Rollup")]
        MilestoneDateRollup = 4,
        [Description("Milestone Rollup")]
        MilestoneRollup = 5,
        [Description("Multiple Baselines Gantt")]
        MultipleBaselinesGantt = 6,
        [Description("Tracking Gantt")]
        TrackingGantt = 7,
        [Description("Gantt with Timeline")]
        GanttWithTimeline = 8,
        [Description("Task Usage")]
        TaskUsage = 9,
        [Description("Network Diagram")]
        NetworkDiagram = 10,
        [Description("Descriptive Network Diagram")]
        DescriptiveNetworkDiagram = 11,
        [Description("Calendar")]
        Calendar = 12,
        [Description("Relationship Diagram")]
        RelationshipDiagram = 13,
        [Description("Task Form")]
        TaskForm = 14,
        [Description("Task Name Form")]
        TaskNameForm = 15,
        [Description("Task Details Form")]
        TaskDetailForm = 16,
        [Description("Task Sheet")]
        TaskSheet = 17,
        [Description("Timeline")]
        Timeline = 18,
        [Description("Team Planner")]
        TeamPlanner = 19,
        [Description("Resource Sheet")]
        ResourceSheet = 20,
        [Description("Resource Usage")]
        ResourceUsage = 21,
        [Description("Resource Form")]
        ResourceForm = 22,
        [Description("Resource Graph")]
        ResourceGraph = 23,
        #endregion
    }

    /// <summary>
    /// Members are listed alphabetically, not by value: pjASAP is 0 and so is
    /// default(MSPConstraintType), although pjALAP (1) is declared first. Enum.GetValues returns
    /// them sorted by number: pjASAP, pjALAP, pjMSO, pjMFO, pjSNET, pjSNLT, pjFNET, pjFNLT.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPConstraintType
    {
        #region MS Project 2013 Enum Body
        [Description("As Late As Possible")]
        pjALAP = 1,
        [Description("As Soon As Possible")]
        pjASAP = 0,
        [Description("Finish No Earlier Than")]
        pjFNET = 6,
        [Description("Finish No Later Than")]
        pjFNLT = 7,
        [Description("Must Finish On")]
        pjMFO = 3,
        [Description("Must Start On")]
        pjMSO = 2,
        [Description("Start No Earlier Than")]
        pjSNET = 4,
        [Description("Start No Later Than")]
        pjSNLT = 5,
        #endregion

    }

    /// <summary>
    /// The day, hour, minute, week, month and year label enums share one layout: 0 is the short
    /// form, 1 the middle form and 2 the long form, each with its abbreviation as Description.
    /// Casting between them keeps the label length, e.g.
    /// (MSPHourLabelDisplay)MSPDayLabelDisplay.displayMiddle is displayMiddle, labelled "hr".
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPDayLabelDisplay
    {
        #region MS Project 2013 Enum Body
        [Description("d")]
        displayShort = 0,
        [Description("dy")]
        displayMiddle = 1,
        [Description("day")]
        displaylong = 2,
        #endregion
    }

    /// <summary>
    /// Implicitly numbered: Predecessor is 0 and the default value, Successor is 1.
    /// </summary>
    public enum MSPDependencyDirection
    {
        Predecessor,
        Successor
    }

    /// <summary>
    /// Implicit values rise with unit size from Minutes = 0 to Years = 5, so comparing two values
    /// as integers orders them by unit size.
    /// </summary>
    public enum MSPDurationType
    {
        Minutes,
        Hours,
        Days,
        Weeks,
        Months,
        Years
    }

    /// <summary>
    /// PercentComplete is 0 and therefore the default method.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPEarnedValueMethod
    {
        #region MS Project 2013 Enum Body
        [Description("% Complete")]
        PercentComplete = 0,
        [Description("Physical Percent Complete")]
        PhysicalPercentComplete = 1,
        #endregion
    }

    /// <summary>
    /// Task is 0 through Assignment = 3. Because Project sits at 2, this enum matches
    /// MSPFieldHavingObject (Task 0, Resource 1, Assignment 2) numerically only for Task and
    /// Resource.
    /// </summary>
    public enum MSPEntityType
    {
        Task,
        Resource,
        Project,
        Assignment
    }

    /// <summary>
    /// Values are explicit: Misc is -1, and no member has the value 11, so casting 11 gives a value
    /// Enum.IsDefined rejects. The first six members match PrimativeFieldDataType by number. After
    /// Cost the two part ways: 6 is OutlineCode here but Work there.
    /// </summary>
    public enum MSPFieldDataType
    {
        Text = 0,
        Number = 1,
        Flag = 2,
        Date = 3,
        Duration = 4,
        Cost = 5,
        OutlineCode = 6,
        Start = 7,
        Finish = 8,
        BaselineStart = 9,
        BaselineFinish = 10,
        Misc = -1,
        BaselineWork = 12,
        BaselineCost = 13,
        BaselineBudgetWork = 14,
        BaselineBudgetCost = 15,
        BaselineDeliverableStart = 16,
        BaselineDeliverableFinish = 17,
        BaselineDuration = 18,
        BaselineEstimatedDuration = 19,
        BaselineEstimatedStart = 20,
        BaselineEstimatedFinish = 21, 
        BaselineFixedCost = 22,
        BaselineFixedCostAccrual = 23
    }

    public enum MSPFieldHavingObject
    {
        Task,
        Resource,
        Assignment
    }

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPHourLabelDisplay
    {
        #region MS Project 2013 Enum Body
        [Description("h")]
        displayShort = 0,
        [Description("hr")]
        displayMiddle = 1,
        [Description("hour")]
        displaylong = 2,
        #endregion
    }

    /// <summary>
    /// ID is 0, so an unset MSPIdentifier means ID rather than UID.
    /// </summary>
    public enum MSPIdentifier
    {
        ID = 0,
        UID = 1
    }

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPMinuteLabelDisplay
    {
        #region MS Project 2013 Enum Body
        [Description("m")]
        displayShort = 0,
        [Description("min")]
        displayMiddle = 1,
        [Description("minute")]
        displaylong = 2,
        #endregion
    }

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPMonthLabelDisplay
    {
        #region MS Project 2013 Enum Body
        [Description("mo")]
        displayShort = 0,
        [Description("mon")]
        displayMiddle = 1,
        [Description("month")]
        displaylong = 2,
        #endregion
    }

    /// <summary>
    /// Work is 0 and the default resource type.
    /// </summary>
    public enum MSPResourceType
    {
        Work,
        Material,
        Cost
    }

    /// <summary>
    /// Matches the first two members of OperationOption by value (AllTasks 0, SelectedTasks 1).
    /// OperationOption adds AllTasksInCurrentFilter as 2, which has no counterpart here.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPSelectionOption
    {
        #region MS Project 2013 Enum Body
        [Description("All Tasks")]
        AllTasks = 0,
        [Description("Selected Tasks")]
        SelectedTasks = 1,
        #endregion
    }

    /// <summary>
    /// Shares member names and values with MSPTaskLinkTypeDescriptive and differs only in
    /// Description text. Casting through int turns the short label "FS" for value 1 into
    /// "Finish-to-Start".
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPTaskLinkType
    {
        #region MS Project 2013 Enum Body
        [Description("FF")]
        pjFinishToFinish = 0,
        [Description("FS")]
        pjFinishToStart = 1,
        [Description("SF")]
        pjStartToFinish = 2,
        [Description("SS")]
        pjStartToStart = 3,
        #endregion
    }

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPTaskLinkTypeDescriptive
    {
        #region MS Project 2013 Enum Body
        [Description("Finish-to-Finish")]
        pjFinishToFinish = 0,
        [Description("Finish-to-Start")]
        pjFinishToStart = 1,
        [Description("Start-to-Finish")]
        pjStartToFinish = 2,
        [Description("Start-to-Start")]
        pjStartToStart = 3,
        #endregion
    }

    /// <summary>
    /// Declared in descending value order; FixedUnits is 0 and so default(MSPTaskType), despite
    /// being listed last.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPTaskType
    {
        #region MS Project 2013 Enum Body
        [Description("Fixed Work")]
        FixedWork = 2,
        [Description("Fixed Duration")]
        FixedDuration = 1,
        [Description("Fixed Units")]
        FixedUnits = 0,
        #endregion
    }

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPWeekLabelDisplay
    {
        #region MS Project 2013 Enum Body
        [Description("w")]
        displayShort = 0,
        [Description("wk")]
        displayMiddle = 1,
        [Description("week")]
        displaylong = 2,
        #endregion
    }

    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum MSPYearLabelDisplay
    {
        #region MS Project 2013 Enum Body
        [Description("y")]
        displayShort = 0,
        [Description("yr")]
        displayMiddle = 1,
        [Description("year")]
        displaylong = 2,
        #endregion
    }

    public enum OperationOption
    {
        AllTasks,
        SelectedTasks,
        AllTasksInCurrentFilter
    }

    /// <summary>
    /// Implicit values 0 to 7; Work and Percent take 6 and 7, numbers that MSPFieldDataType gives
    /// to OutlineCode and Start.
    /// </summary>
    public enum PrimativeFieldDataType
    {
        Text,
        Number,
        Flag,
        Date,
        Duration,
        Cost,
        Work,
        Percent
    }

    /// <summary>
    /// Implicit values 0 to 8, with Title as the default.
    /// </summary>
    public enum ProjectSummaryProperty
    {
        Title,
        Subject,
        Author,
        Manager,
        Company,
        Category,
        Keywords,
        Comments,
        HyperlinkBase
    }

    /// <summary>
    /// SET is 0 and the default action. Enum.ToString yields the upper-case names "SET" and
    /// "CLEARED", and a default Enum.Parse matches only that case.
    /// </summary>
    public enum SnapshotAction
    {
        SET,
        CLEARED
    }

    public enum SnapshotType
    {
        Baseline,
        Interim
    }


    /// <summary>
    /// The number encodes the pair: 0 is plain Start/Finish, n from 1 to 10 is StartN/FinishN, 11
    /// is the actual pair, 12 the plain baseline pair and 12 + n is BaselineN, e.g.
    /// Baseline3Start_Baseline3Finish = 15.
    /// </summary>
    [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum StartFinishFields
    {
        #region MS Project 2013 Enum Body
        [Description("Start/Finish")]
        Start_Finish = 0,
        [Description("Start1/Finish1")]
        Start1_Finish1 = 1,
        [Description("Start2/Finish2")]
        Start2_Finish2 = 2,
        [Description("Start3/Finish3")]
        Start3_Finish3 = 3,
        [Description("Start4/Finish4")]
        Start4_Finish4 = 4,
        [Description("Start5/Finish5")]
        Start5_Finish5 = 5,
        [Description("Start6/Finish6")]
        Start6_Finish6 = 6,
        [Description("Start7/Finish7")]
        Start7_Finish7 = 7,
        [Description("Start8/Finish8")]
        Start8_Finish8 = 8,
        [Description("Start9/Finish9")]
        Start9_Finish9 = 9,
        [Description("Start10/Finish10")]
        Start10_Finish10 = 10,
        [Description("Actual Start/Actual Finish")]
        ActualStart_ActualFinish = 11,
        [Description("Baseline Start/Baseline Finish")]
        BaselineStart_BaselineFinish = 12,
        [Description("Baseline1 Start/Baseline1 Finish")]
        Baseline1Start_Baseline1Finish = 13,
        [Description("Baseline2 Start/Baseline2 Finish")]
        Baseline2Start_Baseline2Finish = 14,
        [Description("Baseline3 Start/Baseline3 Finish")]
        Baseline3Start_Baseline3Finish = 15,
        [Description("Baseline4 Start/Baseline4 Finish")]
        Baseline4Start_Baseline4Finish = 16,
        [Description("Baseline5 Start/Baseline5 Finish")]
        Baseline5Start_Baseline5Finish = 17,
        [Description("Baseline6 Start/Baseline6 Finish")]
        Baseline6Start_Baseline6Finish = 18,
        [Description("Baseline7 Start/Baseline7 Finish")]
        Baseline7Start_Baseline7Finish = 19,
        [Description("Baseline8 Start/Baseline8 Finish")]
        Baseline8Start_Baseline8Finish = 20,
        [Description("Baseline9 Start/Baseline9 Finish")]
        Baseline9Start_Baseline9Finish = 21,
        [Description("Baseline10 Start/Baseline10 Finish")]
        Baseline10Start_Baseline10Finish = 22,
        #endregion
    }

    /// <summary>
    /// Start is 0 and the default.
    /// </summary>
    public enum StartOrFinish
    {
        Start,
        Finish
    }
    #endregion
}
