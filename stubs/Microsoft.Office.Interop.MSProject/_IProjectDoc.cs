// Stands in for the MS Project interop assembly: the project document interface (from 019).
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.MSProject
{
    #region Custom PIA Definitions
    /// <summary>
    /// Dispatch-only interop interface: every member is resolved at run time through IDispatch by
    /// its DispId, so the DispId values, not the member names or their order, must match the host;
    /// changing one silently calls a different property. TypeIdentifier lets this local declaration
    /// stand in for the interop type of the same Guid, so the Guid must stay as is.
    /// </summary>
    [ComImport]
    [Guid("00020B00-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Name")]
    public partial interface _IProjectDoc
    {
        /// <summary>
        /// Dates are typed object because they cross as VARIANTs; a caller should expect a boxed
        /// DateTime or another variant value, and must convert before comparing.
        /// </summary>
        [DispId(7)]
        dynamic ProjectStart { [MethodImpl(MethodImplOptions.InternalCall)][DispId(7)]get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(7)] set; }

        [DispId(8)]
        dynamic ProjectFinish { [MethodImpl(MethodImplOptions.InternalCall)][DispId(8)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(8)] set; }
        [DispId(9)]
        dynamic CurrentDate { [MethodImpl(MethodImplOptions.InternalCall)][DispId(9)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(9)] set; }

        /// <summary>
        /// Declared out of numeric sequence; the DispId, not position, binds it, so reordering
        /// these declarations is harmless.
        /// </summary>
        [DispId(75)]
        dynamic StatusDate { [MethodImpl(MethodImplOptions.InternalCall)][DispId(75)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(75)] set; }

        [DispId(12)]
        bool ScheduleFromStart { [MethodImpl(MethodImplOptions.InternalCall)][DispId(12)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(12)] set; }

        [DispId(56)]
        short MinuteLabelDisplay { [MethodImpl(MethodImplOptions.InternalCall)][DispId(56)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(56)] set; }

        [DispId(57)]
        short HourLabelDisplay { [MethodImpl(MethodImplOptions.InternalCall)][DispId(57)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(57)] set; }

        [DispId(58)]
        short DayLabelDisplay { [MethodImpl(MethodImplOptions.InternalCall)][DispId(58)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(58)] set; }

        [DispId(59)]
        short WeekLabelDisplay { [MethodImpl(MethodImplOptions.InternalCall)][DispId(59)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(59)] set; }

        /// <summary>
        /// The attribute is DispId 6015, not 60 like its neighbours; keep the number exactly as
        /// declared.
        /// </summary>
        [DispId(6015)]
        short MonthLabelDisplay { [MethodImpl(MethodImplOptions.InternalCall)][DispId(6015)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(6015)] set; }

        [DispId(61)]
        bool SpaceBeforeTimeLabels { [MethodImpl(MethodImplOptions.InternalCall)][DispId(61)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(61)] set; }

        [DispId(67)]
        PjTaskFixedType DefaultTaskType { [MethodImpl(MethodImplOptions.InternalCall)][DispId(67)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(67)] set; }

        [DispId(63)]
        bool DefaultEffortDriven { [MethodImpl(MethodImplOptions.InternalCall)][DispId(63)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(63)] set; }

        [DispId(81)]
        PjAccrueAt DefaultFixedCostAccrual { [MethodImpl(MethodImplOptions.InternalCall)][DispId(81)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(81)] set; }

        [DispId(6004)]
        bool ShowEstimatedDuration { [MethodImpl(MethodImplOptions.InternalCall)][DispId(6004)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(6004)] set; }

        [DispId(143)]
        dynamic BaselineStart { [MethodImpl(MethodImplOptions.InternalCall)][DispId(143)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(143)] set; }

        [DispId(144)]
        dynamic BaselineFinish { [MethodImpl(MethodImplOptions.InternalCall)][DispId(144)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(144)] set; }

        [DispId(5101)]
        string CurrencySymbol { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5101)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(5101)] set; }

        [DispId(5102)]
        PjPlacement CurrencySymbolPosition { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5102)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(5102)] set; }

        [DispId(5103)]
        short CurrencyDigits { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5103)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(5103)] set; }

        [DispId(5108)]
        PjUnit DefaultDurationUnits { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5108)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(5108)] set; }

        [DispId(5117)]
        double HoursPerDay { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5117)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(5117)] set; }

        [DispId(5118)]
        double HoursPerWeek { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5118)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(5118)] set; }

        [DispId(5128)]
        double DaysPerMonth { [MethodImpl(MethodImplOptions.InternalCall)][DispId(5128)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(5128)] set; }

        /// <summary>
        /// DispId 0 is the dispatch default member, which the DefaultMember attribute on the
        /// interface also names; reading the document object without a member name yields this
        /// value.
        /// </summary>
        [DispId(0)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0)] set; }

        [DispId(6044)]
        PjEarnedValueMethod DefaultEarnedValueMethod { [MethodImpl(MethodImplOptions.InternalCall)][DispId(6044)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(6044)] set; }

        /// <summary>
        /// PreserveSig here keeps the native return value instead of translating an HRESULT into an
        /// exception, so a failed read may come back without a thrown error.
        /// </summary>
        [DispId(80)]
        Task ProjectSummaryTask { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(80)][return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// Get-only and marshalled as a VARIANT struct; there is no setter, so assigning this
        /// property does not compile.
        /// </summary>
        [DispId(142)]
        dynamic ActualFinish { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(142)][return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(141)]
        dynamic ActualStart { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(141)][return: MarshalAs(UnmanagedType.Struct)] get; }
        /// <summary>
        /// 65524 is the dispatch id used by Office-style object models for the owning Application
        /// object.
        /// </summary>
        [DispId(65524)]
        Application Application { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(65524)][return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// All parameters are optional; an omitted object argument is passed as a missing VARIANT,
        /// and Format falls back to pjMPP through DefaultParameterValue. Callers may use named
        /// arguments to set just Name and Format.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6003)]
        void SaveAs([Optional][MarshalAs(UnmanagedType.Struct)] object Name,
                        [Optional][DefaultParameterValue(PjFileFormat.pjMPP)] PjFileFormat Format,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object Backup,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object ReadOnly,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object TaskInformation,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object Filtered,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object Table,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object UserID,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object DatabasePassWord,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object FormatID,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object Map,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object ClearBaseline,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object ClearActuals,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object ClearResourceRates,
                        [Optional][MarshalAs(UnmanagedType.Struct)] object ClearFixedCosts);
        [DispId(1)]
        Tasks Tasks { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(1)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(2)]
        Resources Resources { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(2)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(10)]
        Calendars BaseCalendars { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(10)][return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// Typed as object and marshalled as IDispatch, so members of the returned property
        /// collections can only be reached late-bound, for example through dynamic.
        /// </summary>
        [DispId(53)]
        dynamic BuiltinDocumentProperties { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(53)][return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(54)]
        dynamic CustomDocumentProperties { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(54)][return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(51)]
        Calendar Calendar { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(51)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(42)]
        string FullName { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(42)][return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(44)]
        List TaskViewList { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(44)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(37)]
        string CurrentView { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(37)][return: MarshalAs(UnmanagedType.BStr)] get; }
        /// <summary>
        /// Reaching this may fail at run time when the host blocks programmatic access to its VBA
        /// project.
        /// </summary>
        [DispId(69)]
        Microsoft.Vbe.Interop.VBProject VBProject { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(69)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(6007)]
        Subprojects Subprojects { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(6007)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(6021)]
        Views Views { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(6021)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(6026)]
        ViewsSingle ViewsSingle { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(6026)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(6048)]
        OutlineCodes OutlineCodes { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(6048)][return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// The getter uses PreserveSig while the setter does not, so a failed set throws a
        /// COMException but a failed get does not.
        /// </summary>
        [DispId(6117)]
        bool NewTasksCreatedAsManual { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)][DispId(6117)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(6117)] set; }
    }
}
#endregion
