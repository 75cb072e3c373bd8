// Stands in for the Microsoft Project interop interfaces: the members the add-ins call (ApplicationClass and the other *Class types implement them).
using System.Collections;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.MSProject
{
    /// <summary>
    /// Declared without the CoClass and Guid attributes of the interop assembly, so here it is a
    /// plain .NET interface. Unlike with the interop type, new Application() does not compile.
    /// </summary>
    public interface Application : _MSProject, _EProjectApp2_Event { }
    public interface Project : _IProjectDoc { }
    /// <summary>Tasks.UniqueID[uid] and the like: lookup of a collection item by unique id.</summary>
    public interface UniqueIDIndex<T> { T this[object UniqueID] { get; } }
    public interface Assignment
    {
        dynamic ActualCost { get; set; }
        dynamic ActualFinish { get; set; }
        dynamic ActualOvertimeWork { get; set; }
        dynamic ActualOvtWorkProtected { get; set; }
        dynamic ActualStart { get; set; }
        dynamic ActualWork { get; set; }
        dynamic ActualWorkProtected { get; set; }
        Application Application { get; }
        dynamic Baseline10BudgetCost { get; set; }
        dynamic Baseline10BudgetWork { get; set; }
        dynamic Baseline10Cost { get; set; }
        dynamic Baseline10Finish { get; set; }
        dynamic Baseline10Start { get; set; }
        dynamic Baseline10Work { get; set; }
        dynamic Baseline1BudgetCost { get; set; }
        dynamic Baseline1BudgetWork { get; set; }
        dynamic Baseline1Cost { get; set; }
        dynamic Baseline1Finish { get; set; }
        dynamic Baseline1Start { get; set; }
        dynamic Baseline1Work { get; set; }
        dynamic Baseline2BudgetCost { get; set; }
        dynamic Baseline2BudgetWork { get; set; }
        dynamic Baseline2Cost { get; set; }
        dynamic Baseline2Finish { get; set; }
        dynamic Baseline2Start { get; set; }
        dynamic Baseline2Work { get; set; }
        dynamic Baseline3BudgetCost { get; set; }
        dynamic Baseline3BudgetWork { get; set; }
        dynamic Baseline3Cost { get; set; }
        dynamic Baseline3Finish { get; set; }
        dynamic Baseline3Start { get; set; }
        dynamic Baseline3Work { get; set; }
        dynamic Baseline4BudgetCost { get; set; }
        dynamic Baseline4BudgetWork { get; set; }
        dynamic Baseline4Cost { get; set; }
        dynamic Baseline4Finish { get; set; }
        dynamic Baseline4Start { get; set; }
        dynamic Baseline4Work { get; set; }
        dynamic Baseline5BudgetCost { get; set; }
        dynamic Baseline5BudgetWork { get; set; }
        dynamic Baseline5Cost { get; set; }
        dynamic Baseline5Finish { get; set; }
        dynamic Baseline5Start { get; set; }
        dynamic Baseline5Work { get; set; }
        dynamic Baseline6BudgetCost { get; set; }
        dynamic Baseline6BudgetWork { get; set; }
        dynamic Baseline6Cost { get; set; }
        dynamic Baseline6Finish { get; set; }
        dynamic Baseline6Start { get; set; }
        dynamic Baseline6Work { get; set; }
        dynamic Baseline7BudgetCost { get; set; }
        dynamic Baseline7BudgetWork { get; set; }
        dynamic Baseline7Cost { get; set; }
        dynamic Baseline7Finish { get; set; }
        dynamic Baseline7Start { get; set; }
        dynamic Baseline7Work { get; set; }
        dynamic Baseline8BudgetCost { get; set; }
        dynamic Baseline8BudgetWork { get; set; }
        dynamic Baseline8Cost { get; set; }
        dynamic Baseline8Finish { get; set; }
        dynamic Baseline8Start { get; set; }
        dynamic Baseline8Work { get; set; }
        dynamic Baseline9BudgetCost { get; set; }
        dynamic Baseline9BudgetWork { get; set; }
        dynamic Baseline9Cost { get; set; }
        dynamic Baseline9Finish { get; set; }
        dynamic Baseline9Start { get; set; }
        dynamic Baseline9Work { get; set; }
        dynamic BaselineBudgetCost { get; set; }
        dynamic BaselineBudgetWork { get; set; }
        dynamic BaselineCost { get; set; }
        dynamic BaselineFinish { get; set; }
        dynamic BaselineStart { get; set; }
        dynamic BaselineWork { get; set; }
        dynamic BudgetCost { get; set; }
        dynamic BudgetWork { get; set; }
        dynamic Confirmed { get; set; }
        dynamic Cost { get; set; }
        dynamic Cost1 { get; set; }
        dynamic Cost10 { get; set; }
        dynamic Cost2 { get; set; }
        dynamic Cost3 { get; set; }
        dynamic Cost4 { get; set; }
        dynamic Cost5 { get; set; }
        dynamic Cost6 { get; set; }
        dynamic Cost7 { get; set; }
        dynamic Cost8 { get; set; }
        dynamic Cost9 { get; set; }
        dynamic CostRateTable { get; set; }
        dynamic Date1 { get; set; }
        dynamic Date10 { get; set; }
        dynamic Date2 { get; set; }
        dynamic Date3 { get; set; }
        dynamic Date4 { get; set; }
        dynamic Date5 { get; set; }
        dynamic Date6 { get; set; }
        dynamic Date7 { get; set; }
        dynamic Date8 { get; set; }
        dynamic Date9 { get; set; }
        dynamic Delay { get; set; }
        dynamic Duration1 { get; set; }
        dynamic Duration10 { get; set; }
        dynamic Duration2 { get; set; }
        dynamic Duration3 { get; set; }
        dynamic Duration4 { get; set; }
        dynamic Duration5 { get; set; }
        dynamic Duration6 { get; set; }
        dynamic Duration7 { get; set; }
        dynamic Duration8 { get; set; }
        dynamic Duration9 { get; set; }
        dynamic EnterpriseCost1 { get; set; }
        dynamic EnterpriseCost10 { get; set; }
        dynamic EnterpriseCost2 { get; set; }
        dynamic EnterpriseCost3 { get; set; }
        dynamic EnterpriseCost4 { get; set; }
        dynamic EnterpriseCost5 { get; set; }
        dynamic EnterpriseCost6 { get; set; }
        dynamic EnterpriseCost7 { get; set; }
        dynamic EnterpriseCost8 { get; set; }
        dynamic EnterpriseCost9 { get; set; }
        dynamic EnterpriseDate1 { get; set; }
        dynamic EnterpriseDate10 { get; set; }
        dynamic EnterpriseDate11 { get; set; }
        dynamic EnterpriseDate12 { get; set; }
        dynamic EnterpriseDate13 { get; set; }
        dynamic EnterpriseDate14 { get; set; }
        dynamic EnterpriseDate15 { get; set; }
        dynamic EnterpriseDate16 { get; set; }
        dynamic EnterpriseDate17 { get; set; }
        dynamic EnterpriseDate18 { get; set; }
        dynamic EnterpriseDate19 { get; set; }
        dynamic EnterpriseDate2 { get; set; }
        dynamic EnterpriseDate20 { get; set; }
        dynamic EnterpriseDate21 { get; set; }
        dynamic EnterpriseDate22 { get; set; }
        dynamic EnterpriseDate23 { get; set; }
        dynamic EnterpriseDate24 { get; set; }
        dynamic EnterpriseDate25 { get; set; }
        dynamic EnterpriseDate26 { get; set; }
        dynamic EnterpriseDate27 { get; set; }
        dynamic EnterpriseDate28 { get; set; }
        dynamic EnterpriseDate29 { get; set; }
        dynamic EnterpriseDate3 { get; set; }
        dynamic EnterpriseDate30 { get; set; }
        dynamic EnterpriseDate4 { get; set; }
        dynamic EnterpriseDate5 { get; set; }
        dynamic EnterpriseDate6 { get; set; }
        dynamic EnterpriseDate7 { get; set; }
        dynamic EnterpriseDate8 { get; set; }
        dynamic EnterpriseDate9 { get; set; }
        dynamic EnterpriseDuration1 { get; set; }
        dynamic EnterpriseDuration10 { get; set; }
        dynamic EnterpriseDuration2 { get; set; }
        dynamic EnterpriseDuration3 { get; set; }
        dynamic EnterpriseDuration4 { get; set; }
        dynamic EnterpriseDuration5 { get; set; }
        dynamic EnterpriseDuration6 { get; set; }
        dynamic EnterpriseDuration7 { get; set; }
        dynamic EnterpriseDuration8 { get; set; }
        dynamic EnterpriseDuration9 { get; set; }
        bool EnterpriseFlag1 { get; set; }
        bool EnterpriseFlag10 { get; set; }
        bool EnterpriseFlag11 { get; set; }
        bool EnterpriseFlag12 { get; set; }
        bool EnterpriseFlag13 { get; set; }
        bool EnterpriseFlag14 { get; set; }
        bool EnterpriseFlag15 { get; set; }
        bool EnterpriseFlag16 { get; set; }
        bool EnterpriseFlag17 { get; set; }
        bool EnterpriseFlag18 { get; set; }
        bool EnterpriseFlag19 { get; set; }
        bool EnterpriseFlag2 { get; set; }
        bool EnterpriseFlag20 { get; set; }
        bool EnterpriseFlag3 { get; set; }
        bool EnterpriseFlag4 { get; set; }
        bool EnterpriseFlag5 { get; set; }
        bool EnterpriseFlag6 { get; set; }
        bool EnterpriseFlag7 { get; set; }
        bool EnterpriseFlag8 { get; set; }
        bool EnterpriseFlag9 { get; set; }
        double EnterpriseNumber1 { get; set; }
        double EnterpriseNumber10 { get; set; }
        double EnterpriseNumber11 { get; set; }
        double EnterpriseNumber12 { get; set; }
        double EnterpriseNumber13 { get; set; }
        double EnterpriseNumber14 { get; set; }
        double EnterpriseNumber15 { get; set; }
        double EnterpriseNumber16 { get; set; }
        double EnterpriseNumber17 { get; set; }
        double EnterpriseNumber18 { get; set; }
        double EnterpriseNumber19 { get; set; }
        double EnterpriseNumber2 { get; set; }
        double EnterpriseNumber20 { get; set; }
        double EnterpriseNumber21 { get; set; }
        double EnterpriseNumber22 { get; set; }
        double EnterpriseNumber23 { get; set; }
        double EnterpriseNumber24 { get; set; }
        double EnterpriseNumber25 { get; set; }
        double EnterpriseNumber26 { get; set; }
        double EnterpriseNumber27 { get; set; }
        double EnterpriseNumber28 { get; set; }
        double EnterpriseNumber29 { get; set; }
        double EnterpriseNumber3 { get; set; }
        double EnterpriseNumber30 { get; set; }
        double EnterpriseNumber31 { get; set; }
        double EnterpriseNumber32 { get; set; }
        double EnterpriseNumber33 { get; set; }
        double EnterpriseNumber34 { get; set; }
        double EnterpriseNumber35 { get; set; }
        double EnterpriseNumber36 { get; set; }
        double EnterpriseNumber37 { get; set; }
        double EnterpriseNumber38 { get; set; }
        double EnterpriseNumber39 { get; set; }
        double EnterpriseNumber4 { get; set; }
        double EnterpriseNumber40 { get; set; }
        double EnterpriseNumber5 { get; set; }
        double EnterpriseNumber6 { get; set; }
        double EnterpriseNumber7 { get; set; }
        double EnterpriseNumber8 { get; set; }
        double EnterpriseNumber9 { get; set; }
        dynamic EnterpriseResourceMultiValue20 { get; set; }
        dynamic EnterpriseResourceMultiValue21 { get; set; }
        dynamic EnterpriseResourceMultiValue22 { get; set; }
        dynamic EnterpriseResourceMultiValue23 { get; set; }
        dynamic EnterpriseResourceMultiValue24 { get; set; }
        dynamic EnterpriseResourceMultiValue25 { get; set; }
        dynamic EnterpriseResourceMultiValue26 { get; set; }
        dynamic EnterpriseResourceMultiValue27 { get; set; }
        dynamic EnterpriseResourceMultiValue28 { get; set; }
        dynamic EnterpriseResourceMultiValue29 { get; set; }
        dynamic EnterpriseResourceOutlineCode1 { get; set; }
        dynamic EnterpriseResourceOutlineCode10 { get; set; }
        dynamic EnterpriseResourceOutlineCode11 { get; set; }
        dynamic EnterpriseResourceOutlineCode12 { get; set; }
        dynamic EnterpriseResourceOutlineCode13 { get; set; }
        dynamic EnterpriseResourceOutlineCode14 { get; set; }
        dynamic EnterpriseResourceOutlineCode15 { get; set; }
        dynamic EnterpriseResourceOutlineCode16 { get; set; }
        dynamic EnterpriseResourceOutlineCode17 { get; set; }
        dynamic EnterpriseResourceOutlineCode18 { get; set; }
        dynamic EnterpriseResourceOutlineCode19 { get; set; }
        dynamic EnterpriseResourceOutlineCode2 { get; set; }
        dynamic EnterpriseResourceOutlineCode20 { get; set; }
        dynamic EnterpriseResourceOutlineCode21 { get; set; }
        dynamic EnterpriseResourceOutlineCode22 { get; set; }
        dynamic EnterpriseResourceOutlineCode23 { get; set; }
        dynamic EnterpriseResourceOutlineCode24 { get; set; }
        dynamic EnterpriseResourceOutlineCode25 { get; set; }
        dynamic EnterpriseResourceOutlineCode26 { get; set; }
        dynamic EnterpriseResourceOutlineCode27 { get; set; }
        dynamic EnterpriseResourceOutlineCode28 { get; set; }
        dynamic EnterpriseResourceOutlineCode29 { get; set; }
        dynamic EnterpriseResourceOutlineCode3 { get; set; }
        dynamic EnterpriseResourceOutlineCode4 { get; set; }
        dynamic EnterpriseResourceOutlineCode5 { get; set; }
        dynamic EnterpriseResourceOutlineCode6 { get; set; }
        dynamic EnterpriseResourceOutlineCode7 { get; set; }
        dynamic EnterpriseResourceOutlineCode8 { get; set; }
        dynamic EnterpriseResourceOutlineCode9 { get; set; }
        dynamic EnterpriseResourceRBS { get; set; }
        string EnterpriseText1 { get; set; }
        string EnterpriseText10 { get; set; }
        string EnterpriseText11 { get; set; }
        string EnterpriseText12 { get; set; }
        string EnterpriseText13 { get; set; }
        string EnterpriseText14 { get; set; }
        string EnterpriseText15 { get; set; }
        string EnterpriseText16 { get; set; }
        string EnterpriseText17 { get; set; }
        string EnterpriseText18 { get; set; }
        string EnterpriseText19 { get; set; }
        string EnterpriseText2 { get; set; }
        string EnterpriseText20 { get; set; }
        string EnterpriseText21 { get; set; }
        string EnterpriseText22 { get; set; }
        string EnterpriseText23 { get; set; }
        string EnterpriseText24 { get; set; }
        string EnterpriseText25 { get; set; }
        string EnterpriseText26 { get; set; }
        string EnterpriseText27 { get; set; }
        string EnterpriseText28 { get; set; }
        string EnterpriseText29 { get; set; }
        string EnterpriseText3 { get; set; }
        string EnterpriseText30 { get; set; }
        string EnterpriseText31 { get; set; }
        string EnterpriseText32 { get; set; }
        string EnterpriseText33 { get; set; }
        string EnterpriseText34 { get; set; }
        string EnterpriseText35 { get; set; }
        string EnterpriseText36 { get; set; }
        string EnterpriseText37 { get; set; }
        string EnterpriseText38 { get; set; }
        string EnterpriseText39 { get; set; }
        string EnterpriseText4 { get; set; }
        string EnterpriseText40 { get; set; }
        string EnterpriseText5 { get; set; }
        string EnterpriseText6 { get; set; }
        string EnterpriseText7 { get; set; }
        string EnterpriseText8 { get; set; }
        string EnterpriseText9 { get; set; }
        dynamic Finish { get; set; }
        dynamic Finish1 { get; set; }
        dynamic Finish10 { get; set; }
        dynamic Finish2 { get; set; }
        dynamic Finish3 { get; set; }
        dynamic Finish4 { get; set; }
        dynamic Finish5 { get; set; }
        dynamic Finish6 { get; set; }
        dynamic Finish7 { get; set; }
        dynamic Finish8 { get; set; }
        dynamic Finish9 { get; set; }
        bool Flag1 { get; set; }
        bool Flag10 { get; set; }
        bool Flag11 { get; set; }
        bool Flag12 { get; set; }
        bool Flag13 { get; set; }
        bool Flag14 { get; set; }
        bool Flag15 { get; set; }
        bool Flag16 { get; set; }
        bool Flag17 { get; set; }
        bool Flag18 { get; set; }
        bool Flag19 { get; set; }
        bool Flag2 { get; set; }
        bool Flag20 { get; set; }
        bool Flag3 { get; set; }
        bool Flag4 { get; set; }
        bool Flag5 { get; set; }
        bool Flag6 { get; set; }
        bool Flag7 { get; set; }
        bool Flag8 { get; set; }
        bool Flag9 { get; set; }
        string Hyperlink { get; set; }
        string HyperlinkAddress { get; set; }
        string HyperlinkHREF { get; set; }
        string HyperlinkScreenTip { get; set; }
        string HyperlinkSubAddress { get; set; }
        dynamic LevelingDelay { get; set; }
        string Notes { get; set; }
        double Number1 { get; set; }
        double Number10 { get; set; }
        double Number11 { get; set; }
        double Number12 { get; set; }
        double Number13 { get; set; }
        double Number14 { get; set; }
        double Number15 { get; set; }
        double Number16 { get; set; }
        double Number17 { get; set; }
        double Number18 { get; set; }
        double Number19 { get; set; }
        double Number2 { get; set; }
        double Number20 { get; set; }
        double Number3 { get; set; }
        double Number4 { get; set; }
        double Number5 { get; set; }
        double Number6 { get; set; }
        double Number7 { get; set; }
        double Number8 { get; set; }
        double Number9 { get; set; }
        dynamic OvertimeWork { get; set; }
        dynamic Owner { get; set; }
        dynamic PercentWorkComplete { get; set; }
        dynamic RegularWork { get; set; }
        dynamic RemainingCost { get; set; }
        dynamic RemainingOvertimeWork { get; set; }
        dynamic RemainingWork { get; set; }
        Resource Resource { get; }
        int ResourceID { get; set; }
        string ResourceName { get; set; }
        PjResourceRequestType ResourceRequestType { get; set; }
        PjResourceTypes ResourceType { get; set; }
        int ResourceUniqueID { get; set; }
        dynamic ResponsePending { get; set; }
        dynamic Start { get; set; }
        dynamic Start1 { get; set; }
        dynamic Start10 { get; set; }
        dynamic Start2 { get; set; }
        dynamic Start3 { get; set; }
        dynamic Start4 { get; set; }
        dynamic Start5 { get; set; }
        dynamic Start6 { get; set; }
        dynamic Start7 { get; set; }
        dynamic Start8 { get; set; }
        dynamic Start9 { get; set; }
        Task Task { get; }
        int TaskID { get; set; }
        string TaskName { get; set; }
        int TaskUniqueID { get; set; }
        dynamic TeamStatusPending { get; set; }
        string Text1 { get; set; }
        string Text10 { get; set; }
        string Text11 { get; set; }
        string Text12 { get; set; }
        string Text13 { get; set; }
        string Text14 { get; set; }
        string Text15 { get; set; }
        string Text16 { get; set; }
        string Text17 { get; set; }
        string Text18 { get; set; }
        string Text19 { get; set; }
        string Text2 { get; set; }
        string Text20 { get; set; }
        string Text21 { get; set; }
        string Text22 { get; set; }
        string Text23 { get; set; }
        string Text24 { get; set; }
        string Text25 { get; set; }
        string Text26 { get; set; }
        string Text27 { get; set; }
        string Text28 { get; set; }
        string Text29 { get; set; }
        string Text3 { get; set; }
        string Text30 { get; set; }
        string Text4 { get; set; }
        string Text5 { get; set; }
        string Text6 { get; set; }
        string Text7 { get; set; }
        string Text8 { get; set; }
        string Text9 { get; set; }
        /// <summary>
        /// Settable here, while MS Project's assignment UniqueID is read-only.
        /// </summary>
        int UniqueID { get; set; }
        dynamic Units { get; set; }
        dynamic Work { get; set; }
        PjWorkContourType WorkContour { get; set; }
        /// <summary>
        /// Only GetField is declared here. The interop Assignment also has SetField.
        /// </summary>
        string GetField(PjAssignmentField FieldID);
        /// <summary>
        /// Type defaults to actual work and the unit to days here. In MS Project, Type defaults to
        /// pjAssignmentTimescaledWork and TimeScaleUnit to pjTimescaleWeeks.
        /// </summary>
        TimeScaleValues TimeScaleData(object StartDate, object EndDate, PjAssignmentTimescaledData Type = PjAssignmentTimescaledData.pjAssignmentTimescaledActualWork, PjTimescaleUnit TimeScaleUnit = PjTimescaleUnit.pjTimescaleDays, int Count = 1);
        void Delete();
    }
    public interface Assignments : IEnumerable
    {
        int Count { get; }
        Assignment this[object Index] { get; }
        Assignment Add([Optional] object TaskID, [Optional] object ResourceID, [Optional] object Units);
    }
    public interface Calendar
    {
        Application Application { get; }
        Exceptions Exceptions { get; }
        string Guid { get; }
        /// <summary>
        /// Read-only in this interface, while MS Project's Calendar.Name can be set.
        /// </summary>
        string Name { get; }
        WeekDays WeekDays { get; }
        WorkWeeks WorkWeeks { get; }
        Period Period(object Start, [Optional] object Finish);
    }
    public interface Calendars : IEnumerable
    {
        int Count { get; }
        Calendar this[object Index] { get; }
    }
    public interface EventInfo
    {
        bool Cancel { get; set; }
    }
    /// <summary>
    /// Name, Finish and Delete, which MS Project's Exception has, are not declared. Through this
    /// interface an exception's end date cannot be read.
    /// </summary>
    public interface Exception
    {
        int DaysOfWeek { get; set; }
        PjMonth Month { get; set; }
        int MonthDay { get; set; }
        PjExceptionItem MonthItem { get; set; }
        PjExceptionPosition MonthPosition { get; set; }
        int Occurrences { get; set; }
        Calendar Parent { get; }
        int Period { get; set; }
        Shift Shift1 { get; }
        Shift Shift2 { get; }
        Shift Shift3 { get; }
        Shift Shift4 { get; }
        Shift Shift5 { get; }
        dynamic Start { get; set; }
        PjExceptionType Type { get; set; }
    }
    /// <summary>
    /// No Add is declared, unlike MS Project's Exceptions. Exceptions cannot be created through
    /// this interface.
    /// </summary>
    public interface Exceptions : IEnumerable
    {
        int Count { get; }
        Exception this[object Index] { get; }
    }
    public interface Filter
    {
        string Name { get; }
        void Delete();
    }
    public interface Group
    {
        string Name { get; }
        void Delete();
    }
    public interface Group2
    {
        GroupCriteria2 GroupCriteria { get; }
        bool MaintainHierarchy { get; set; }
        string Name { get; }
        void Delete();
    }
    public interface GroupCriteria2 : IEnumerable
    {
        int Count { get; }
        GroupCriterion2 this[object Index] { get; }
        /// <summary>
        /// The interop AddEx also takes font style, color, pattern and grouping arguments after
        /// these four. Only the first four are declared here.
        /// </summary>
        GroupCriterion2 AddEx(string FieldName, [Optional] object Ascending, [Optional] object FontName, [Optional] object FontSize);
    }
    public interface GroupCriterion2
    {
        int CellColorEx { get; set; }
        string FieldName { get; set; }
        PjColor FontColor { get; set; }
        int FontSize { get; set; }
        dynamic GroupInterval { get; set; }
        PjGroupOn GroupOn { get; set; }
    }
    public interface List : IEnumerable
    {
        int Count { get; }
        object this[object Index] { get; }
    }
    public interface OutlineCode
    {
        string DefaultValue { get; }
        PjField FieldID { get; }
    }
    public interface OutlineCodes : IEnumerable
    {
        int Count { get; }
        OutlineCode this[object Index] { get; }
    }
    public interface Pane
    {
        View View();
    }
    public interface Period
    {
        Shift Shift1 { get; }
        Shift Shift2 { get; }
        Shift Shift3 { get; }
        Shift Shift4 { get; }
        Shift Shift5 { get; }
        bool Working { get; set; }
    }
    public interface Profile
    {
        PjConnectionState ConnectionState { get; set; }
        string Name { get; set; }
        PjProfileType Type { get; set; }
        string Server { get; set; }
    }
    public interface Profiles : IEnumerable
    {
        int Count { get; }
        Profile this[object Index] { get; }
        Profile ActiveProfile { get; }
        Profile DefaultProfile { get; }
    }
    public partial interface _IProjectDoc
    {
        string CurrentGroup { get; }
        string CurrentTable { get; }
        TaskGroups2 TaskGroups2 { get; }
    }
    public partial interface Projects
    {
        int Count { get; }
        Project this[object Index] { get; }
    }
    public interface Resource
    {
        Application Application { get; }
        Assignments Assignments { get; }
        string BaseCalendar { get; set; }
        dynamic BaselineCost { get; set; }
        dynamic BaselineWork { get; set; }
        Calendar Calendar { get; }
        string Code { get; set; }
        dynamic CostPerUse { get; set; }
        dynamic CostRateTables { get; set; }
        string Group { get; set; }
        /// <summary>
        /// Settable here, while in MS Project a resource's ID is read-only and follows its row.
        /// </summary>
        int ID { get; set; }
        string MaterialLabel { get; set; }
        dynamic MaxUnits { get; set; }
        string Name { get; set; }
        dynamic OvertimeRate { get; set; }
        string Project { get; set; }
        dynamic StandardRate { get; set; }
        PjResourceTypes Type { get; set; }
        /// <summary>
        /// Settable here, while MS Project's resource UniqueID is read-only.
        /// </summary>
        int UniqueID { get; set; }
        string GetField(PjField FieldID);
        void SetField(PjField FieldID, string Value);
        void Delete();
        /// <summary>
        /// Type defaults to baseline work and the unit to days here. In MS Project, Type defaults
        /// to pjResourceTimescaledWork and TimeScaleUnit to pjTimescaleWeeks.
        /// </summary>
        TimeScaleValues TimeScaleData(object StartDate, object EndDate, PjResourceTimescaledData Type = PjResourceTimescaledData.pjResourceTimescaledBaselineWork, PjTimescaleUnit TimeScaleUnit = PjTimescaleUnit.pjTimescaleDays, int Count = 1);
    }
    public interface Resources : IEnumerable
    {
        int Count { get; }
        Resource this[object Index] { get; }
        /// <summary>
        /// In the interop library UniqueID is an indexed property of the collection itself, which
        /// C# can call with brackets only on COM types. Returning an object with an indexer lets
        /// resources.UniqueID[uid] compile the same way here.
        /// </summary>
        UniqueIDIndex<Resource> UniqueID { get; }
    }
    public interface Shift
    {
        dynamic Finish { get; set; }
        dynamic Start { get; set; }
        void Clear();
    }
    public interface SplitPart
    {
        dynamic Finish { get; }
        dynamic Start { get; }
        void Delete();
    }
    public interface SplitParts : IEnumerable
    {
        int Count { get; }
        SplitPart this[object Index] { get; }
    }
    /// <summary>
    /// MS Project's StartDriver has no indexer over two dates. It reports what drives a task's
    /// start, such as predecessors, calendars and constraints.
    /// </summary>
    public interface StartDriver
    {
        /// <summary>Working minutes between two dates on the task calendar, as the add-ins read it for manual tasks.</summary>
        double this[object StartDate, object FinishDate] { get; }
    }
    public interface Subproject
    {
        Task InsertedProjectSummary { get; }
        string Path { get; set; }
        Project SourceProject { get; }
    }
    public partial interface Subprojects
    {
        Subproject this[object Index] { get; }
    }
    public interface Table
    {
        string Name { get; }
        void Delete();
    }
    public interface Tables : IEnumerable
    {
        int Count { get; }
        Table this[object Index] { get; }
    }
    public partial interface Task
    {
        dynamic ACWP { get; set; }
        dynamic Active { get; set; }
        dynamic ActualCost { get; set; }
        dynamic ActualDuration { get; set; }
        dynamic ActualFinish { get; set; }
        dynamic ActualOvertimeCost { get; set; }
        dynamic ActualOvertimeWork { get; set; }
        dynamic ActualOvertimeWorkProtected { get; set; }
        dynamic ActualStart { get; set; }
        dynamic ActualWork { get; set; }
        dynamic ActualWorkProtected { get; set; }
        Application Application { get; }
        Assignments Assignments { get; }
        dynamic BCWP { get; set; }
        dynamic BCWS { get; set; }
        dynamic Baseline10BudgetCost { get; set; }
        dynamic Baseline10BudgetWork { get; set; }
        dynamic Baseline10Cost { get; set; }
        dynamic Baseline10DeliverableFinish { get; set; }
        dynamic Baseline10DeliverableStart { get; set; }
        dynamic Baseline10Duration { get; set; }
        dynamic Baseline10DurationEstimated { get; set; }
        string Baseline10DurationText { get; set; }
        dynamic Baseline10Finish { get; set; }
        string Baseline10FinishText { get; set; }
        dynamic Baseline10FixedCost { get; set; }
        PjAccrueAt Baseline10FixedCostAccrual { get; set; }
        dynamic Baseline10Start { get; set; }
        string Baseline10StartText { get; set; }
        dynamic Baseline10Work { get; set; }
        dynamic Baseline1BudgetCost { get; set; }
        dynamic Baseline1BudgetWork { get; set; }
        dynamic Baseline1Cost { get; set; }
        dynamic Baseline1DeliverableFinish { get; set; }
        dynamic Baseline1DeliverableStart { get; set; }
        dynamic Baseline1Duration { get; set; }
        dynamic Baseline1DurationEstimated { get; set; }
        string Baseline1DurationText { get; set; }
        dynamic Baseline1Finish { get; set; }
        string Baseline1FinishText { get; set; }
        dynamic Baseline1FixedCost { get; set; }
        PjAccrueAt Baseline1FixedCostAccrual { get; set; }
        dynamic Baseline1Start { get; set; }
        string Baseline1StartText { get; set; }
        dynamic Baseline1Work { get; set; }
        dynamic Baseline2BudgetCost { get; set; }
        dynamic Baseline2BudgetWork { get; set; }
        dynamic Baseline2Cost { get; set; }
        dynamic Baseline2DeliverableFinish { get; set; }
        dynamic Baseline2DeliverableStart { get; set; }
        dynamic Baseline2Duration { get; set; }
        dynamic Baseline2DurationEstimated { get; set; }
        string Baseline2DurationText { get; set; }
        dynamic Baseline2Finish { get; set; }
        string Baseline2FinishText { get; set; }
        dynamic Baseline2FixedCost { get; set; }
        PjAccrueAt Baseline2FixedCostAccrual { get; set; }
        dynamic Baseline2Start { get; set; }
        string Baseline2StartText { get; set; }
        dynamic Baseline2Work { get; set; }
        dynamic Baseline3BudgetCost { get; set; }
        dynamic Baseline3BudgetWork { get; set; }
        dynamic Baseline3Cost { get; set; }
        dynamic Baseline3DeliverableFinish { get; set; }
        dynamic Baseline3DeliverableStart { get; set; }
        dynamic Baseline3Duration { get; set; }
        dynamic Baseline3DurationEstimated { get; set; }
        string Baseline3DurationText { get; set; }
        dynamic Baseline3Finish { get; set; }
        string Baseline3FinishText { get; set; }
        dynamic Baseline3FixedCost { get; set; }
        PjAccrueAt Baseline3FixedCostAccrual { get; set; }
        dynamic Baseline3Start { get; set; }
        string Baseline3StartText { get; set; }
        dynamic Baseline3Work { get; set; }
        dynamic Baseline4BudgetCost { get; set; }
        dynamic Baseline4BudgetWork { get; set; }
        dynamic Baseline4Cost { get; set; }
        dynamic Baseline4DeliverableFinish { get; set; }
        dynamic Baseline4DeliverableStart { get; set; }
        dynamic Baseline4Duration { get; set; }
        dynamic Baseline4DurationEstimated { get; set; }
        string Baseline4DurationText { get; set; }
        dynamic Baseline4Finish { get; set; }
        string Baseline4FinishText { get; set; }
        dynamic Baseline4FixedCost { get; set; }
        PjAccrueAt Baseline4FixedCostAccrual { get; set; }
        dynamic Baseline4Start { get; set; }
        string Baseline4StartText { get; set; }
        dynamic Baseline4Work { get; set; }
        dynamic Baseline5BudgetCost { get; set; }
        dynamic Baseline5BudgetWork { get; set; }
        dynamic Baseline5Cost { get; set; }
        dynamic Baseline5DeliverableFinish { get; set; }
        dynamic Baseline5DeliverableStart { get; set; }
        dynamic Baseline5Duration { get; set; }
        dynamic Baseline5DurationEstimated { get; set; }
        string Baseline5DurationText { get; set; }
        dynamic Baseline5Finish { get; set; }
        string Baseline5FinishText { get; set; }
        dynamic Baseline5FixedCost { get; set; }
        PjAccrueAt Baseline5FixedCostAccrual { get; set; }
        dynamic Baseline5Start { get; set; }
        string Baseline5StartText { get; set; }
        dynamic Baseline5Work { get; set; }
        dynamic Baseline6BudgetCost { get; set; }
        dynamic Baseline6BudgetWork { get; set; }
        dynamic Baseline6Cost { get; set; }
        dynamic Baseline6DeliverableFinish { get; set; }
        dynamic Baseline6DeliverableStart { get; set; }
        dynamic Baseline6Duration { get; set; }
        dynamic Baseline6DurationEstimated { get; set; }
        string Baseline6DurationText { get; set; }
        dynamic Baseline6Finish { get; set; }
        string Baseline6FinishText { get; set; }
        dynamic Baseline6FixedCost { get; set; }
        PjAccrueAt Baseline6FixedCostAccrual { get; set; }
        dynamic Baseline6Start { get; set; }
        string Baseline6StartText { get; set; }
        dynamic Baseline6Work { get; set; }
        dynamic Baseline7BudgetCost { get; set; }
        dynamic Baseline7BudgetWork { get; set; }
        dynamic Baseline7Cost { get; set; }
        dynamic Baseline7DeliverableFinish { get; set; }
        dynamic Baseline7DeliverableStart { get; set; }
        dynamic Baseline7Duration { get; set; }
        dynamic Baseline7DurationEstimated { get; set; }
        string Baseline7DurationText { get; set; }
        dynamic Baseline7Finish { get; set; }
        string Baseline7FinishText { get; set; }
        dynamic Baseline7FixedCost { get; set; }
        PjAccrueAt Baseline7FixedCostAccrual { get; set; }
        dynamic Baseline7Start { get; set; }
        string Baseline7StartText { get; set; }
        dynamic Baseline7Work { get; set; }
        dynamic Baseline8BudgetCost { get; set; }
        dynamic Baseline8BudgetWork { get; set; }
        dynamic Baseline8Cost { get; set; }
        dynamic Baseline8DeliverableFinish { get; set; }
        dynamic Baseline8DeliverableStart { get; set; }
        dynamic Baseline8Duration { get; set; }
        dynamic Baseline8DurationEstimated { get; set; }
        string Baseline8DurationText { get; set; }
        dynamic Baseline8Finish { get; set; }
        string Baseline8FinishText { get; set; }
        dynamic Baseline8FixedCost { get; set; }
        PjAccrueAt Baseline8FixedCostAccrual { get; set; }
        dynamic Baseline8Start { get; set; }
        string Baseline8StartText { get; set; }
        dynamic Baseline8Work { get; set; }
        dynamic Baseline9BudgetCost { get; set; }
        dynamic Baseline9BudgetWork { get; set; }
        dynamic Baseline9Cost { get; set; }
        dynamic Baseline9DeliverableFinish { get; set; }
        dynamic Baseline9DeliverableStart { get; set; }
        dynamic Baseline9Duration { get; set; }
        dynamic Baseline9DurationEstimated { get; set; }
        string Baseline9DurationText { get; set; }
        dynamic Baseline9Finish { get; set; }
        string Baseline9FinishText { get; set; }
        dynamic Baseline9FixedCost { get; set; }
        PjAccrueAt Baseline9FixedCostAccrual { get; set; }
        dynamic Baseline9Start { get; set; }
        string Baseline9StartText { get; set; }
        dynamic Baseline9Work { get; set; }
        dynamic BaselineBudgetCost { get; set; }
        dynamic BaselineBudgetWork { get; set; }
        dynamic BaselineCost { get; set; }
        dynamic BaselineDeliverableFinish { get; set; }
        dynamic BaselineDeliverableStart { get; set; }
        dynamic BaselineDuration { get; set; }
        dynamic BaselineDurationEstimated { get; set; }
        string BaselineDurationText { get; set; }
        dynamic BaselineFinish { get; set; }
        string BaselineFinishText { get; set; }
        dynamic BaselineFixedCost { get; set; }
        PjAccrueAt BaselineFixedCostAccrual { get; set; }
        dynamic BaselineStart { get; set; }
        string BaselineStartText { get; set; }
        dynamic BaselineWork { get; set; }
        dynamic BudgetCost { get; set; }
        dynamic BudgetWork { get; set; }
        dynamic CPI { get; set; }
        dynamic CV { get; set; }
        dynamic CVPercent { get; set; }
        string Calendar { get; set; }
        string CalendarGuid { get; set; }
        Calendar CalendarObject { get; }
        dynamic Confirmed { get; set; }
        dynamic ConstraintDate { get; set; }
        dynamic ConstraintType { get; set; }
        string Contact { get; set; }
        dynamic Cost { get; set; }
        dynamic Cost1 { get; set; }
        dynamic Cost10 { get; set; }
        dynamic Cost2 { get; set; }
        dynamic Cost3 { get; set; }
        dynamic Cost4 { get; set; }
        dynamic Cost5 { get; set; }
        dynamic Cost6 { get; set; }
        dynamic Cost7 { get; set; }
        dynamic Cost8 { get; set; }
        dynamic Cost9 { get; set; }
        dynamic CostVariance { get; set; }
        dynamic Created { get; set; }
        dynamic Critical { get; set; }
        dynamic Date1 { get; set; }
        dynamic Date10 { get; set; }
        dynamic Date2 { get; set; }
        dynamic Date3 { get; set; }
        dynamic Date4 { get; set; }
        dynamic Date5 { get; set; }
        dynamic Date6 { get; set; }
        dynamic Date7 { get; set; }
        dynamic Date8 { get; set; }
        dynamic Date9 { get; set; }
        dynamic Deadline { get; set; }
        dynamic DeliverableFinish { get; set; }
        string DeliverableGuid { get; set; }
        string DeliverableName { get; set; }
        dynamic DeliverableStart { get; set; }
        short DeliverableType { get; set; }
        dynamic Duration { get; set; }
        dynamic Duration1 { get; set; }
        dynamic Duration10 { get; set; }
        dynamic Duration10Estimated { get; set; }
        dynamic Duration1Estimated { get; set; }
        dynamic Duration2 { get; set; }
        dynamic Duration2Estimated { get; set; }
        dynamic Duration3 { get; set; }
        dynamic Duration3Estimated { get; set; }
        dynamic Duration4 { get; set; }
        dynamic Duration4Estimated { get; set; }
        dynamic Duration5 { get; set; }
        dynamic Duration5Estimated { get; set; }
        dynamic Duration6 { get; set; }
        dynamic Duration6Estimated { get; set; }
        dynamic Duration7 { get; set; }
        dynamic Duration7Estimated { get; set; }
        dynamic Duration8 { get; set; }
        dynamic Duration8Estimated { get; set; }
        dynamic Duration9 { get; set; }
        dynamic Duration9Estimated { get; set; }
        string DurationText { get; set; }
        dynamic DurationVariance { get; set; }
        dynamic EAC { get; set; }
        dynamic EarlyFinish { get; set; }
        dynamic EarlyStart { get; set; }
        PjEarnedValueMethod EarnedValueMethod { get; set; }
        dynamic EffortDriven { get; set; }
        dynamic EnterpriseCost1 { get; set; }
        dynamic EnterpriseCost10 { get; set; }
        dynamic EnterpriseCost2 { get; set; }
        dynamic EnterpriseCost3 { get; set; }
        dynamic EnterpriseCost4 { get; set; }
        dynamic EnterpriseCost5 { get; set; }
        dynamic EnterpriseCost6 { get; set; }
        dynamic EnterpriseCost7 { get; set; }
        dynamic EnterpriseCost8 { get; set; }
        dynamic EnterpriseCost9 { get; set; }
        dynamic EnterpriseDate1 { get; set; }
        dynamic EnterpriseDate10 { get; set; }
        dynamic EnterpriseDate11 { get; set; }
        dynamic EnterpriseDate12 { get; set; }
        dynamic EnterpriseDate13 { get; set; }
        dynamic EnterpriseDate14 { get; set; }
        dynamic EnterpriseDate15 { get; set; }
        dynamic EnterpriseDate16 { get; set; }
        dynamic EnterpriseDate17 { get; set; }
        dynamic EnterpriseDate18 { get; set; }
        dynamic EnterpriseDate19 { get; set; }
        dynamic EnterpriseDate2 { get; set; }
        dynamic EnterpriseDate20 { get; set; }
        dynamic EnterpriseDate21 { get; set; }
        dynamic EnterpriseDate22 { get; set; }
        dynamic EnterpriseDate23 { get; set; }
        dynamic EnterpriseDate24 { get; set; }
        dynamic EnterpriseDate25 { get; set; }
        dynamic EnterpriseDate26 { get; set; }
        dynamic EnterpriseDate27 { get; set; }
        dynamic EnterpriseDate28 { get; set; }
        dynamic EnterpriseDate29 { get; set; }
        dynamic EnterpriseDate3 { get; set; }
        dynamic EnterpriseDate30 { get; set; }
        dynamic EnterpriseDate4 { get; set; }
        dynamic EnterpriseDate5 { get; set; }
        dynamic EnterpriseDate6 { get; set; }
        dynamic EnterpriseDate7 { get; set; }
        dynamic EnterpriseDate8 { get; set; }
        dynamic EnterpriseDate9 { get; set; }
        dynamic EnterpriseDuration1 { get; set; }
        dynamic EnterpriseDuration10 { get; set; }
        dynamic EnterpriseDuration2 { get; set; }
        dynamic EnterpriseDuration3 { get; set; }
        dynamic EnterpriseDuration4 { get; set; }
        dynamic EnterpriseDuration5 { get; set; }
        dynamic EnterpriseDuration6 { get; set; }
        dynamic EnterpriseDuration7 { get; set; }
        dynamic EnterpriseDuration8 { get; set; }
        dynamic EnterpriseDuration9 { get; set; }
        bool EnterpriseFlag1 { get; set; }
        bool EnterpriseFlag10 { get; set; }
        bool EnterpriseFlag11 { get; set; }
        bool EnterpriseFlag12 { get; set; }
        bool EnterpriseFlag13 { get; set; }
        bool EnterpriseFlag14 { get; set; }
        bool EnterpriseFlag15 { get; set; }
        bool EnterpriseFlag16 { get; set; }
        bool EnterpriseFlag17 { get; set; }
        bool EnterpriseFlag18 { get; set; }
        bool EnterpriseFlag19 { get; set; }
        bool EnterpriseFlag2 { get; set; }
        bool EnterpriseFlag20 { get; set; }
        bool EnterpriseFlag3 { get; set; }
        bool EnterpriseFlag4 { get; set; }
        bool EnterpriseFlag5 { get; set; }
        bool EnterpriseFlag6 { get; set; }
        bool EnterpriseFlag7 { get; set; }
        bool EnterpriseFlag8 { get; set; }
        bool EnterpriseFlag9 { get; set; }
        double EnterpriseNumber1 { get; set; }
        double EnterpriseNumber10 { get; set; }
        double EnterpriseNumber11 { get; set; }
        double EnterpriseNumber12 { get; set; }
        double EnterpriseNumber13 { get; set; }
        double EnterpriseNumber14 { get; set; }
        double EnterpriseNumber15 { get; set; }
        double EnterpriseNumber16 { get; set; }
        double EnterpriseNumber17 { get; set; }
        double EnterpriseNumber18 { get; set; }
        double EnterpriseNumber19 { get; set; }
        double EnterpriseNumber2 { get; set; }
        double EnterpriseNumber20 { get; set; }
        double EnterpriseNumber21 { get; set; }
        double EnterpriseNumber22 { get; set; }
        double EnterpriseNumber23 { get; set; }
        double EnterpriseNumber24 { get; set; }
        double EnterpriseNumber25 { get; set; }
        double EnterpriseNumber26 { get; set; }
        double EnterpriseNumber27 { get; set; }
        double EnterpriseNumber28 { get; set; }
        double EnterpriseNumber29 { get; set; }
        double EnterpriseNumber3 { get; set; }
        double EnterpriseNumber30 { get; set; }
        double EnterpriseNumber31 { get; set; }
        double EnterpriseNumber32 { get; set; }
        double EnterpriseNumber33 { get; set; }
        double EnterpriseNumber34 { get; set; }
        double EnterpriseNumber35 { get; set; }
        double EnterpriseNumber36 { get; set; }
        double EnterpriseNumber37 { get; set; }
        double EnterpriseNumber38 { get; set; }
        double EnterpriseNumber39 { get; set; }
        double EnterpriseNumber4 { get; set; }
        double EnterpriseNumber40 { get; set; }
        double EnterpriseNumber5 { get; set; }
        double EnterpriseNumber6 { get; set; }
        double EnterpriseNumber7 { get; set; }
        double EnterpriseNumber8 { get; set; }
        double EnterpriseNumber9 { get; set; }
        string EnterpriseOutlineCode1 { get; set; }
        string EnterpriseOutlineCode10 { get; set; }
        string EnterpriseOutlineCode11 { get; set; }
        string EnterpriseOutlineCode12 { get; set; }
        string EnterpriseOutlineCode13 { get; set; }
        string EnterpriseOutlineCode14 { get; set; }
        string EnterpriseOutlineCode15 { get; set; }
        string EnterpriseOutlineCode16 { get; set; }
        string EnterpriseOutlineCode17 { get; set; }
        string EnterpriseOutlineCode18 { get; set; }
        string EnterpriseOutlineCode19 { get; set; }
        string EnterpriseOutlineCode2 { get; set; }
        string EnterpriseOutlineCode20 { get; set; }
        string EnterpriseOutlineCode21 { get; set; }
        string EnterpriseOutlineCode22 { get; set; }
        string EnterpriseOutlineCode23 { get; set; }
        string EnterpriseOutlineCode24 { get; set; }
        string EnterpriseOutlineCode25 { get; set; }
        string EnterpriseOutlineCode26 { get; set; }
        string EnterpriseOutlineCode27 { get; set; }
        string EnterpriseOutlineCode28 { get; set; }
        string EnterpriseOutlineCode29 { get; set; }
        string EnterpriseOutlineCode3 { get; set; }
        string EnterpriseOutlineCode30 { get; set; }
        string EnterpriseOutlineCode4 { get; set; }
        string EnterpriseOutlineCode5 { get; set; }
        string EnterpriseOutlineCode6 { get; set; }
        string EnterpriseOutlineCode7 { get; set; }
        string EnterpriseOutlineCode8 { get; set; }
        string EnterpriseOutlineCode9 { get; set; }
        dynamic EnterpriseProjectCost1 { get; set; }
        dynamic EnterpriseProjectCost10 { get; set; }
        dynamic EnterpriseProjectCost2 { get; set; }
        dynamic EnterpriseProjectCost3 { get; set; }
        dynamic EnterpriseProjectCost4 { get; set; }
        dynamic EnterpriseProjectCost5 { get; set; }
        dynamic EnterpriseProjectCost6 { get; set; }
        dynamic EnterpriseProjectCost7 { get; set; }
        dynamic EnterpriseProjectCost8 { get; set; }
        dynamic EnterpriseProjectCost9 { get; set; }
        dynamic EnterpriseProjectDate1 { get; set; }
        dynamic EnterpriseProjectDate10 { get; set; }
        dynamic EnterpriseProjectDate11 { get; set; }
        dynamic EnterpriseProjectDate12 { get; set; }
        dynamic EnterpriseProjectDate13 { get; set; }
        dynamic EnterpriseProjectDate14 { get; set; }
        dynamic EnterpriseProjectDate15 { get; set; }
        dynamic EnterpriseProjectDate16 { get; set; }
        dynamic EnterpriseProjectDate17 { get; set; }
        dynamic EnterpriseProjectDate18 { get; set; }
        dynamic EnterpriseProjectDate19 { get; set; }
        dynamic EnterpriseProjectDate2 { get; set; }
        dynamic EnterpriseProjectDate20 { get; set; }
        dynamic EnterpriseProjectDate21 { get; set; }
        dynamic EnterpriseProjectDate22 { get; set; }
        dynamic EnterpriseProjectDate23 { get; set; }
        dynamic EnterpriseProjectDate24 { get; set; }
        dynamic EnterpriseProjectDate25 { get; set; }
        dynamic EnterpriseProjectDate26 { get; set; }
        dynamic EnterpriseProjectDate27 { get; set; }
        dynamic EnterpriseProjectDate28 { get; set; }
        dynamic EnterpriseProjectDate29 { get; set; }
        dynamic EnterpriseProjectDate3 { get; set; }
        dynamic EnterpriseProjectDate30 { get; set; }
        dynamic EnterpriseProjectDate4 { get; set; }
        dynamic EnterpriseProjectDate5 { get; set; }
        dynamic EnterpriseProjectDate6 { get; set; }
        dynamic EnterpriseProjectDate7 { get; set; }
        dynamic EnterpriseProjectDate8 { get; set; }
        dynamic EnterpriseProjectDate9 { get; set; }
        dynamic EnterpriseProjectDuration1 { get; set; }
        dynamic EnterpriseProjectDuration10 { get; set; }
        dynamic EnterpriseProjectDuration2 { get; set; }
        dynamic EnterpriseProjectDuration3 { get; set; }
        dynamic EnterpriseProjectDuration4 { get; set; }
        dynamic EnterpriseProjectDuration5 { get; set; }
        dynamic EnterpriseProjectDuration6 { get; set; }
        dynamic EnterpriseProjectDuration7 { get; set; }
        dynamic EnterpriseProjectDuration8 { get; set; }
        dynamic EnterpriseProjectDuration9 { get; set; }
        bool EnterpriseProjectFlag1 { get; set; }
        bool EnterpriseProjectFlag10 { get; set; }
        bool EnterpriseProjectFlag11 { get; set; }
        bool EnterpriseProjectFlag12 { get; set; }
        bool EnterpriseProjectFlag13 { get; set; }
        bool EnterpriseProjectFlag14 { get; set; }
        bool EnterpriseProjectFlag15 { get; set; }
        bool EnterpriseProjectFlag16 { get; set; }
        bool EnterpriseProjectFlag17 { get; set; }
        bool EnterpriseProjectFlag18 { get; set; }
        bool EnterpriseProjectFlag19 { get; set; }
        bool EnterpriseProjectFlag2 { get; set; }
        bool EnterpriseProjectFlag20 { get; set; }
        bool EnterpriseProjectFlag3 { get; set; }
        bool EnterpriseProjectFlag4 { get; set; }
        bool EnterpriseProjectFlag5 { get; set; }
        bool EnterpriseProjectFlag6 { get; set; }
        bool EnterpriseProjectFlag7 { get; set; }
        bool EnterpriseProjectFlag8 { get; set; }
        bool EnterpriseProjectFlag9 { get; set; }
        double EnterpriseProjectNumber1 { get; set; }
        double EnterpriseProjectNumber10 { get; set; }
        double EnterpriseProjectNumber11 { get; set; }
        double EnterpriseProjectNumber12 { get; set; }
        double EnterpriseProjectNumber13 { get; set; }
        double EnterpriseProjectNumber14 { get; set; }
        double EnterpriseProjectNumber15 { get; set; }
        double EnterpriseProjectNumber16 { get; set; }
        double EnterpriseProjectNumber17 { get; set; }
        double EnterpriseProjectNumber18 { get; set; }
        double EnterpriseProjectNumber19 { get; set; }
        double EnterpriseProjectNumber2 { get; set; }
        double EnterpriseProjectNumber20 { get; set; }
        double EnterpriseProjectNumber21 { get; set; }
        double EnterpriseProjectNumber22 { get; set; }
        double EnterpriseProjectNumber23 { get; set; }
        double EnterpriseProjectNumber24 { get; set; }
        double EnterpriseProjectNumber25 { get; set; }
        double EnterpriseProjectNumber26 { get; set; }
        double EnterpriseProjectNumber27 { get; set; }
        double EnterpriseProjectNumber28 { get; set; }
        double EnterpriseProjectNumber29 { get; set; }
        double EnterpriseProjectNumber3 { get; set; }
        double EnterpriseProjectNumber30 { get; set; }
        double EnterpriseProjectNumber31 { get; set; }
        double EnterpriseProjectNumber32 { get; set; }
        double EnterpriseProjectNumber33 { get; set; }
        double EnterpriseProjectNumber34 { get; set; }
        double EnterpriseProjectNumber35 { get; set; }
        double EnterpriseProjectNumber36 { get; set; }
        double EnterpriseProjectNumber37 { get; set; }
        double EnterpriseProjectNumber38 { get; set; }
        double EnterpriseProjectNumber39 { get; set; }
        double EnterpriseProjectNumber4 { get; set; }
        double EnterpriseProjectNumber40 { get; set; }
        double EnterpriseProjectNumber5 { get; set; }
        double EnterpriseProjectNumber6 { get; set; }
        double EnterpriseProjectNumber7 { get; set; }
        double EnterpriseProjectNumber8 { get; set; }
        double EnterpriseProjectNumber9 { get; set; }
        string EnterpriseProjectOutlineCode1 { get; set; }
        string EnterpriseProjectOutlineCode10 { get; set; }
        string EnterpriseProjectOutlineCode11 { get; set; }
        string EnterpriseProjectOutlineCode12 { get; set; }
        string EnterpriseProjectOutlineCode13 { get; set; }
        string EnterpriseProjectOutlineCode14 { get; set; }
        string EnterpriseProjectOutlineCode15 { get; set; }
        string EnterpriseProjectOutlineCode16 { get; set; }
        string EnterpriseProjectOutlineCode17 { get; set; }
        string EnterpriseProjectOutlineCode18 { get; set; }
        string EnterpriseProjectOutlineCode19 { get; set; }
        string EnterpriseProjectOutlineCode2 { get; set; }
        string EnterpriseProjectOutlineCode20 { get; set; }
        string EnterpriseProjectOutlineCode21 { get; set; }
        string EnterpriseProjectOutlineCode22 { get; set; }
        string EnterpriseProjectOutlineCode23 { get; set; }
        string EnterpriseProjectOutlineCode24 { get; set; }
        string EnterpriseProjectOutlineCode25 { get; set; }
        string EnterpriseProjectOutlineCode26 { get; set; }
        string EnterpriseProjectOutlineCode27 { get; set; }
        string EnterpriseProjectOutlineCode28 { get; set; }
        string EnterpriseProjectOutlineCode29 { get; set; }
        string EnterpriseProjectOutlineCode3 { get; set; }
        string EnterpriseProjectOutlineCode30 { get; set; }
        string EnterpriseProjectOutlineCode4 { get; set; }
        string EnterpriseProjectOutlineCode5 { get; set; }
        string EnterpriseProjectOutlineCode6 { get; set; }
        string EnterpriseProjectOutlineCode7 { get; set; }
        string EnterpriseProjectOutlineCode8 { get; set; }
        string EnterpriseProjectOutlineCode9 { get; set; }
        string EnterpriseProjectText1 { get; set; }
        string EnterpriseProjectText10 { get; set; }
        string EnterpriseProjectText11 { get; set; }
        string EnterpriseProjectText12 { get; set; }
        string EnterpriseProjectText13 { get; set; }
        string EnterpriseProjectText14 { get; set; }
        string EnterpriseProjectText15 { get; set; }
        string EnterpriseProjectText16 { get; set; }
        string EnterpriseProjectText17 { get; set; }
        string EnterpriseProjectText18 { get; set; }
        string EnterpriseProjectText19 { get; set; }
        string EnterpriseProjectText2 { get; set; }
        string EnterpriseProjectText20 { get; set; }
        string EnterpriseProjectText21 { get; set; }
        string EnterpriseProjectText22 { get; set; }
        string EnterpriseProjectText23 { get; set; }
        string EnterpriseProjectText24 { get; set; }
        string EnterpriseProjectText25 { get; set; }
        string EnterpriseProjectText26 { get; set; }
        string EnterpriseProjectText27 { get; set; }
        string EnterpriseProjectText28 { get; set; }
        string EnterpriseProjectText29 { get; set; }
        string EnterpriseProjectText3 { get; set; }
        string EnterpriseProjectText30 { get; set; }
        string EnterpriseProjectText31 { get; set; }
        string EnterpriseProjectText32 { get; set; }
        string EnterpriseProjectText33 { get; set; }
        string EnterpriseProjectText34 { get; set; }
        string EnterpriseProjectText35 { get; set; }
        string EnterpriseProjectText36 { get; set; }
        string EnterpriseProjectText37 { get; set; }
        string EnterpriseProjectText38 { get; set; }
        string EnterpriseProjectText39 { get; set; }
        string EnterpriseProjectText4 { get; set; }
        string EnterpriseProjectText40 { get; set; }
        string EnterpriseProjectText5 { get; set; }
        string EnterpriseProjectText6 { get; set; }
        string EnterpriseProjectText7 { get; set; }
        string EnterpriseProjectText8 { get; set; }
        string EnterpriseProjectText9 { get; set; }
        string EnterpriseText1 { get; set; }
        string EnterpriseText10 { get; set; }
        string EnterpriseText11 { get; set; }
        string EnterpriseText12 { get; set; }
        string EnterpriseText13 { get; set; }
        string EnterpriseText14 { get; set; }
        string EnterpriseText15 { get; set; }
        string EnterpriseText16 { get; set; }
        string EnterpriseText17 { get; set; }
        string EnterpriseText18 { get; set; }
        string EnterpriseText19 { get; set; }
        string EnterpriseText2 { get; set; }
        string EnterpriseText20 { get; set; }
        string EnterpriseText21 { get; set; }
        string EnterpriseText22 { get; set; }
        string EnterpriseText23 { get; set; }
        string EnterpriseText24 { get; set; }
        string EnterpriseText25 { get; set; }
        string EnterpriseText26 { get; set; }
        string EnterpriseText27 { get; set; }
        string EnterpriseText28 { get; set; }
        string EnterpriseText29 { get; set; }
        string EnterpriseText3 { get; set; }
        string EnterpriseText30 { get; set; }
        string EnterpriseText31 { get; set; }
        string EnterpriseText32 { get; set; }
        string EnterpriseText33 { get; set; }
        string EnterpriseText34 { get; set; }
        string EnterpriseText35 { get; set; }
        string EnterpriseText36 { get; set; }
        string EnterpriseText37 { get; set; }
        string EnterpriseText38 { get; set; }
        string EnterpriseText39 { get; set; }
        string EnterpriseText4 { get; set; }
        string EnterpriseText40 { get; set; }
        string EnterpriseText5 { get; set; }
        string EnterpriseText6 { get; set; }
        string EnterpriseText7 { get; set; }
        string EnterpriseText8 { get; set; }
        string EnterpriseText9 { get; set; }
        string ErrorMessage { get; set; }
        dynamic Estimated { get; set; }
        dynamic ExternalTask { get; set; }
        dynamic Finish1 { get; set; }
        dynamic Finish10 { get; set; }
        dynamic Finish2 { get; set; }
        dynamic Finish3 { get; set; }
        dynamic Finish4 { get; set; }
        dynamic Finish5 { get; set; }
        dynamic Finish6 { get; set; }
        dynamic Finish7 { get; set; }
        dynamic Finish8 { get; set; }
        dynamic Finish9 { get; set; }
        dynamic FinishSlack { get; set; }
        string FinishText { get; set; }
        dynamic FinishVariance { get; set; }
        dynamic FixedCost { get; set; }
        PjAccrueAt FixedCostAccrual { get; set; }
        dynamic FixedDuration { get; set; }
        bool Flag1 { get; set; }
        bool Flag10 { get; set; }
        bool Flag11 { get; set; }
        bool Flag12 { get; set; }
        bool Flag13 { get; set; }
        bool Flag14 { get; set; }
        bool Flag15 { get; set; }
        bool Flag16 { get; set; }
        bool Flag17 { get; set; }
        bool Flag18 { get; set; }
        bool Flag19 { get; set; }
        bool Flag2 { get; set; }
        bool Flag20 { get; set; }
        bool Flag3 { get; set; }
        bool Flag4 { get; set; }
        bool Flag5 { get; set; }
        bool Flag6 { get; set; }
        bool Flag7 { get; set; }
        bool Flag8 { get; set; }
        bool Flag9 { get; set; }
        dynamic FreeSlack { get; set; }
        dynamic GroupBySummary { get; set; }
        string Guid { get; set; }
        dynamic HideBar { get; set; }
        string Hyperlink { get; set; }
        string HyperlinkAddress { get; set; }
        string HyperlinkHREF { get; set; }
        string HyperlinkScreenTip { get; set; }
        string HyperlinkSubAddress { get; set; }
        /// <summary>
        /// Settable here, while in MS Project a task's ID is read-only and follows its row.
        /// </summary>
        int ID { get; set; }
        dynamic IgnoreResourceCalendar { get; set; }
        dynamic IgnoreWarnings { get; set; }
        dynamic Index { get; set; }
        dynamic IsDurationValid { get; set; }
        dynamic IsFinishValid { get; set; }
        dynamic IsPublished { get; set; }
        dynamic IsStartValid { get; set; }
        dynamic LateFinish { get; set; }
        dynamic LateStart { get; set; }
        dynamic LevelIndividualAssignments { get; set; }
        dynamic LevelingCanSplit { get; set; }
        dynamic LevelingDelay { get; set; }
        dynamic LinkedFields { get; set; }
        dynamic Manual { get; set; }
        dynamic Marked { get; set; }
        dynamic Milestone { get; set; }
        string Name { get; set; }
        string Notes { get; set; }
        double Number1 { get; set; }
        double Number10 { get; set; }
        double Number11 { get; set; }
        double Number12 { get; set; }
        double Number13 { get; set; }
        double Number14 { get; set; }
        double Number15 { get; set; }
        double Number16 { get; set; }
        double Number17 { get; set; }
        double Number18 { get; set; }
        double Number19 { get; set; }
        double Number2 { get; set; }
        double Number20 { get; set; }
        double Number3 { get; set; }
        double Number4 { get; set; }
        double Number5 { get; set; }
        double Number6 { get; set; }
        double Number7 { get; set; }
        double Number8 { get; set; }
        double Number9 { get; set; }
        dynamic Objects { get; set; }
        Tasks OutlineChildren { get; }
        string OutlineCode1 { get; set; }
        string OutlineCode10 { get; set; }
        string OutlineCode2 { get; set; }
        string OutlineCode3 { get; set; }
        string OutlineCode4 { get; set; }
        string OutlineCode5 { get; set; }
        string OutlineCode6 { get; set; }
        string OutlineCode7 { get; set; }
        string OutlineCode8 { get; set; }
        string OutlineCode9 { get; set; }
        short OutlineLevel { get; set; }
        string OutlineNumber { get; set; }
        Task OutlineParent { get; }
        dynamic Overallocated { get; set; }
        dynamic OvertimeCost { get; set; }
        dynamic OvertimeWork { get; set; }
        dynamic PathDrivenSuccessor { get; set; }
        dynamic PathDrivingPredecessor { get; set; }
        dynamic PathPredecessor { get; set; }
        dynamic PathSuccessor { get; set; }
        dynamic PercentComplete { get; set; }
        dynamic PercentWorkComplete { get; set; }
        dynamic PhysicalPercentComplete { get; set; }
        dynamic Placeholder { get; set; }
        Tasks PredecessorTasks { get; }
        string Predecessors { get; set; }
        dynamic PreleveledFinish { get; set; }
        dynamic PreleveledStart { get; set; }
        dynamic Priority { get; set; }
        string Project { get; set; }
        dynamic RecalcFlags { get; set; }
        dynamic Recurring { get; set; }
        dynamic RegularWork { get; set; }
        dynamic RemainingCost { get; set; }
        dynamic RemainingDuration { get; set; }
        dynamic RemainingOvertimeCost { get; set; }
        dynamic RemainingOvertimeWork { get; set; }
        dynamic RemainingWork { get; set; }
        string ResourceGroup { get; set; }
        string ResourceInitials { get; set; }
        string ResourceNames { get; set; }
        string ResourcePhonetics { get; set; }
        Resources Resources { get; }
        dynamic ResponsePending { get; set; }
        dynamic Resume { get; set; }
        dynamic ResumeNoEarlierThan { get; set; }
        dynamic Rollup { get; set; }
        dynamic SPI { get; set; }
        dynamic SV { get; set; }
        dynamic SVPercent { get; set; }
        dynamic ScheduledDuration { get; set; }
        dynamic ScheduledFinish { get; set; }
        dynamic ScheduledStart { get; set; }
        SplitParts SplitParts { get; }
        dynamic Start { get; set; }
        dynamic Start1 { get; set; }
        dynamic Start10 { get; set; }
        dynamic Start2 { get; set; }
        dynamic Start3 { get; set; }
        dynamic Start4 { get; set; }
        dynamic Start5 { get; set; }
        dynamic Start6 { get; set; }
        dynamic Start7 { get; set; }
        dynamic Start8 { get; set; }
        dynamic Start9 { get; set; }
        StartDriver StartDriver { get; }
        dynamic StartSlack { get; set; }
        string StartText { get; set; }
        dynamic StartVariance { get; set; }
        PjStatusType Status { get; set; }
        string StatusManagerName { get; set; }
        dynamic Stop { get; set; }
        dynamic SubProjectReadOnly { get; set; }
        string Subproject { get; set; }
        Tasks SuccessorTasks { get; }
        string Successors { get; set; }
        /// <summary>
        /// Settable here, while MS Project's Task.Summary is read-only and follows the outline.
        /// </summary>
        dynamic Summary { get; set; }
        dynamic TCPI { get; set; }
        TaskDependencies TaskDependencies { get; }
        dynamic TeamStatusPending { get; set; }
        string Text1 { get; set; }
        string Text10 { get; set; }
        string Text11 { get; set; }
        string Text12 { get; set; }
        string Text13 { get; set; }
        string Text14 { get; set; }
        string Text15 { get; set; }
        string Text16 { get; set; }
        string Text17 { get; set; }
        string Text18 { get; set; }
        string Text19 { get; set; }
        string Text2 { get; set; }
        string Text20 { get; set; }
        string Text21 { get; set; }
        string Text22 { get; set; }
        string Text23 { get; set; }
        string Text24 { get; set; }
        string Text25 { get; set; }
        string Text26 { get; set; }
        string Text27 { get; set; }
        string Text28 { get; set; }
        string Text29 { get; set; }
        string Text3 { get; set; }
        string Text30 { get; set; }
        string Text4 { get; set; }
        string Text5 { get; set; }
        string Text6 { get; set; }
        string Text7 { get; set; }
        string Text8 { get; set; }
        string Text9 { get; set; }
        dynamic TotalSlack { get; set; }
        PjTaskFixedType Type { get; set; }
        string UniqueIDPredecessors { get; set; }
        string UniqueIDSuccessors { get; set; }
        dynamic UpdateNeeded { get; set; }
        dynamic VAC { get; set; }
        string WBS { get; set; }
        string WBSPredecessors { get; set; }
        string WBSSuccessors { get; set; }
        dynamic Warning { get; set; }
        dynamic Work { get; set; }
        dynamic WorkVariance { get; set; }
        void SetField(PjField FieldID, string Value);
        void Delete();
        void LinkPredecessors(object Tasks, [Optional] object Link, [Optional] object Lag);
        void LinkSuccessors(object Tasks, [Optional] object Link, [Optional] object Lag);
        void UnlinkPredecessors(object Tasks);
        void UnlinkSuccessors(object Tasks);
        void Split(object StartSplitOn, object EndSplitOn);
        /// <summary>
        /// Type defaults to actual work and the unit to days here. In MS Project, Type defaults to
        /// pjTaskTimescaledWork and TimeScaleUnit to pjTimescaleWeeks.
        /// </summary>
        TimeScaleValues TimeScaleData(object StartDate, object EndDate, PjTaskTimescaledData Type = PjTaskTimescaledData.pjTaskTimescaledActualWork, PjTimescaleUnit TimeScaleUnit = PjTimescaleUnit.pjTimescaleDays, int Count = 1);
        void OutlineShowSubTasks();
    }
    public interface TaskDependencies : IEnumerable
    {
        int Count { get; }
        TaskDependency this[object Index] { get; }
    }
    public interface TaskDependency
    {
        Application Application { get; }
        Task From { get; }
        dynamic Lag { get; set; }
        PjFormatUnit LagType { get; }
        Task Parent { get; }
        Task To { get; }
        PjTaskLinkType Type { get; set; }
    }
    public interface TaskGroups2 : IEnumerable
    {
        int Count { get; }
        Group2 this[object Index] { get; }
        Group2 Add(string Name, string FieldName);
    }
    public partial interface Tasks
    {
        int Count { get; }
        Application Application { get; }
        /// <summary>
        /// As with Resources.UniqueID, an object with an indexer stands in for the interop's
        /// indexed UniqueID property, so tasks.UniqueID[uid] compiles.
        /// </summary>
        UniqueIDIndex<Task> UniqueID { get; }
        Task Add([Optional] object Name, [Optional] object Before);
    }
    /// <summary>
    /// EndDate, which MS Project's TimeScaleValue has, is not declared here. The end of a period
    /// cannot be read through this interface.
    /// </summary>
    public interface TimeScaleValue
    {
        dynamic StartDate { get; set; }
        dynamic Value { get; set; }
    }
    public interface TimeScaleValues : IEnumerable
    {
        int Count { get; }
        TimeScaleValue this[object Index] { get; }
    }
    public interface View
    {
        string Name { get; }
        PjViewScreen Screen { get; }
        PjItemType Type { get; }
        void Apply();
        void Delete();
    }
    public interface ViewSingle
    {
        PjViewScreen Screen { get; }
        PjItemType Type { get; }
    }
    public interface Views : IEnumerable
    {
        int Count { get; }
        View this[object Index] { get; }
    }
    public interface ViewsSingle : IEnumerable
    {
        int Count { get; }
        ViewSingle this[object Index] { get; }
    }
    public interface WeekDay
    {
        Shift Shift1 { get; }
        Shift Shift2 { get; }
        Shift Shift3 { get; }
        Shift Shift4 { get; }
        Shift Shift5 { get; }
        bool Working { get; set; }
    }
    public interface WeekDays : IEnumerable
    {
        int Count { get; }
        WeekDay this[object Index] { get; }
    }
    public partial interface Window
    {
        Application Application { get; }
        Pane BottomPane { get; }
        Pane TopPane { get; }
    }
    /// <summary>
    /// Name is not declared and Start and Finish are read-only here. In MS Project a work week's
    /// name and dates can be read and set.
    /// </summary>
    public interface WorkWeek
    {
        dynamic Finish { get; }
        dynamic Start { get; }
        WorkWeekDays WeekDays { get; }
    }
    public interface WorkWeekDay
    {
        Shift Shift1 { get; }
        Shift Shift2 { get; }
        Shift Shift3 { get; }
        Shift Shift4 { get; }
        Shift Shift5 { get; }
        bool Working { get; set; }
    }
    public interface WorkWeekDays : IEnumerable
    {
        int Count { get; }
        WorkWeekDay this[object Index] { get; }
    }
    /// <summary>
    /// No Add is declared, unlike MS Project's WorkWeeks. Work weeks cannot be created through this
    /// interface.
    /// </summary>
    public interface WorkWeeks : IEnumerable
    {
        int Count { get; }
        WorkWeek this[object Index] { get; }
    }
    public partial interface Selection
    {
        Resources Resources { get; }
    }
    public partial interface _MSProject
    {
        PjCalculation Calculation { get; set; }
        string Caption { get; set; }
        bool UpdateProject([Optional] object All, [Optional] object UpdateDate, [Optional] object Action);
        PjDateFormat DefaultDateFormat { get; set; }
        PjWeekday StartWeekOn { get; set; }
        dynamic StatusBar { get; set; }
        /// <summary>
        /// Settable here, while MS Project's Application.Version is read-only.
        /// </summary>
        string Version { get; set; }
        bool BaseCalendarCreate(object Name, [Optional] object FromName);
        bool BaselineSave([Optional] object All, [Optional] object Copy, [Optional] object Into, [Optional] object RollupToSummaryTasks, [Optional] object RollupFromSubtasks, [Optional] object SetDate);
        string CustomFieldGetName(PjCustomField FieldID);
        dynamic DateAdd(object StartDate, object Duration, [Optional] object Calendar);
        dynamic DateSubtract(object StartDate, object Duration, [Optional] object Calendar);
        bool EditDelete();
        PjField FieldNameToFieldConstant(string FieldName, PjFieldType FieldType = PjFieldType.pjTask);
        bool FilterApply(string Name, [Optional] object Highlight, [Optional] object Value1, [Optional] object Value2);
        bool FilterClear();
        bool FindEx([Optional] object Field, [Optional] object Test, [Optional] object Value, [Optional] object Next, [Optional] object MatchCase, [Optional] object FieldID, [Optional] object TestID);
        bool GroupApply(string Name);
        bool GroupClear();
        bool OrganizerMoveItem([Optional] object Type, [Optional] object FileName, [Optional] object ToFileName, [Optional] object Name, [Optional] object Tasks);
        bool OutlineShowAllTasks();
        bool Quit(PjSaveType SaveChanges = PjSaveType.pjPromptSave);
        bool OrganizerDeleteItem([Optional] object Type, [Optional] object FileName, [Optional] object Name, [Optional] object Tasks);
        bool SelectSheet();
        bool SetTaskFieldByID(PjField FieldID, string Value, [Optional] object AllSelectedTasks, [Optional] object Create, [Optional] object TaskID, [Optional] object ProjectName);
        bool SummaryTasksShow([Optional] object Show);
        bool TableApply(string Name);
        bool ViewApply(string Name, [Optional] object SinglePane, [Optional] object Toggle);
        bool ViewApplyEx([Optional] object Name, [Optional] object SinglePane, [Optional] object Toggle, [Optional] object ActionBarPane, [Optional] object ViewType);
        bool WindowUnhide([Optional] object Name);
        bool WindowActivate([Optional] object WindowName, [Optional] object DialogID, [Optional] object TopPane);
    }
}
