// Stands in for the MS Project interop assembly: the application interface (from 016; the rest of it is in Microsoft.Office.Interop.MSProject.cs).
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.MSProject
{

    
    public partial interface _MSProject
    {
        /// <summary>
        /// This stub gives Application a setter, but in the MS Project object model Application is
        /// read-only.
        /// </summary>
        [DispId(65524)]
        Microsoft.Office.Interop.MSProject.Application Application { [DispId(65524)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(65524)] [MethodImpl(MethodImplOptions.InternalCall)] set; }

        [DispId(5150)]
        string UserName { [DispId(5150)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(5150)] [MethodImpl(MethodImplOptions.InternalCall)] set; }

        /// <summary>
        /// Profiles is read-only in MS Project, so only this stub lets it be set.
        /// </summary>
        [DispId(5038)]
        Profiles Profiles { [DispId(5038)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(5038)] [MethodImpl(MethodImplOptions.InternalCall)] set; }

        /// <summary>
        /// GlobalViews is read-only in MS Project, so the setter exists only in this stub.
        /// </summary>
        [DispId(5068)]
        Views GlobalViews { [DispId(5068)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(5068)] [MethodImpl(MethodImplOptions.InternalCall)] set; }

        /// <summary>
        /// GlobalTaskTables is read-only in MS Project, so the setter exists only in this stub.
        /// </summary>
        [DispId(5071)]
        Tables GlobalTaskTables { [DispId(5071)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(5071)] [MethodImpl(MethodImplOptions.InternalCall)] set; }

        [DispId(5025)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        dynamic DateDifference([MarshalAs(UnmanagedType.Struct)] object StartDate, [MarshalAs(UnmanagedType.Struct)] object FinishDate, [MarshalAs(UnmanagedType.Struct), Optional] object Calendar);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5067)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FieldConstantToFieldName(PjField Field);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(107)]
        bool FileSaveAs([MarshalAs(UnmanagedType.Struct), Optional] object Name, [Optional, DefaultParameterValue(PjFileFormat.pjMPP)] PjFileFormat Format, [MarshalAs(UnmanagedType.Struct), Optional] object Backup, [MarshalAs(UnmanagedType.Struct), Optional] object ReadOnly, [MarshalAs(UnmanagedType.Struct), Optional] object TaskInformation, [MarshalAs(UnmanagedType.Struct), Optional] object Filtered, [MarshalAs(UnmanagedType.Struct), Optional] object Table, [MarshalAs(UnmanagedType.Struct), Optional] object UserID, [MarshalAs(UnmanagedType.Struct), Optional] object DatabasePassWord, [MarshalAs(UnmanagedType.Struct), Optional] object FormatID, [MarshalAs(UnmanagedType.Struct), Optional] object Map, [MarshalAs(UnmanagedType.Struct), Optional] object Password, [MarshalAs(UnmanagedType.Struct), Optional] object WriteResPassword, [MarshalAs(UnmanagedType.Struct), Optional] object ClearBaseline, [MarshalAs(UnmanagedType.Struct), Optional] object ClearActuals, [MarshalAs(UnmanagedType.Struct), Optional] object ClearResourceRates, [MarshalAs(UnmanagedType.Struct), Optional] object ClearFixedCosts, [MarshalAs(UnmanagedType.Struct), Optional] object XMLName, [MarshalAs(UnmanagedType.Struct), Optional] object ClearConfirmed);
        [DispId(215)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Find([MarshalAs(UnmanagedType.Struct), Optional] object Field, [MarshalAs(UnmanagedType.Struct), Optional] object Test, [MarshalAs(UnmanagedType.Struct), Optional] object Value, [MarshalAs(UnmanagedType.Struct), Optional] object Next, [MarshalAs(UnmanagedType.Struct), Optional] object MatchCase, [MarshalAs(UnmanagedType.Struct), Optional] object FieldID, [MarshalAs(UnmanagedType.Struct), Optional] object TestID);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(216)]
        bool SelectAll();
        [DispId(2041)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SelectBeginning([MarshalAs(UnmanagedType.Struct), Optional] object Extend);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2042)]
        bool SelectEnd([MarshalAs(UnmanagedType.Struct), Optional] object Extend);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2049)]
        bool SelectCellUp([MarshalAs(UnmanagedType.Struct), Optional] object NumCells, [MarshalAs(UnmanagedType.Struct), Optional] object Extend);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2050)]
        bool SelectCellDown([MarshalAs(UnmanagedType.Struct), Optional] object NumCells, [MarshalAs(UnmanagedType.Struct), Optional] object Extend);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2045)]
        bool SelectRow([MarshalAs(UnmanagedType.Struct), Optional] object Row, [MarshalAs(UnmanagedType.Struct), Optional] object RowRelative, [MarshalAs(UnmanagedType.Struct), Optional] object Height, [MarshalAs(UnmanagedType.Struct), Optional] object Extend, [MarshalAs(UnmanagedType.Struct), Optional] object Add);
        [DispId(2034)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool CalculateProject();
        [DispId(903)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Sort([MarshalAs(UnmanagedType.Struct), Optional] object Key1, [MarshalAs(UnmanagedType.Struct), Optional] object Ascending1, [MarshalAs(UnmanagedType.Struct), Optional] object Key2, [MarshalAs(UnmanagedType.Struct), Optional] object Ascending2, [MarshalAs(UnmanagedType.Struct), Optional] object Key3, [MarshalAs(UnmanagedType.Struct), Optional] object Ascending3, [MarshalAs(UnmanagedType.Struct), Optional] object Renumber, [MarshalAs(UnmanagedType.Struct), Optional] object Outline);
        [DispId(2262)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool OptionsViewEx([MarshalAs(UnmanagedType.Struct), Optional] object DefaultView, [MarshalAs(UnmanagedType.Struct), Optional] object DateFormat, [MarshalAs(UnmanagedType.Struct), Optional] object ProjectSummary, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayStatusBar, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayEntryBar, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayScrollBars, [MarshalAs(UnmanagedType.Struct), Optional] object CurrencySymbol, [MarshalAs(UnmanagedType.Struct), Optional] object SymbolPlacement, [MarshalAs(UnmanagedType.Struct), Optional] object CurrencyDigits, [MarshalAs(UnmanagedType.Struct), Optional] object ProjectCurrency, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayOutlineNumber, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayOutlineSymbols, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayNameIndent, [MarshalAs(UnmanagedType.Struct), Optional] object DisplaySummaryTasks, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayOLEIndicator, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayExternalSuccessors, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayExternalPredecessors, [MarshalAs(UnmanagedType.Struct), Optional] object CrossProjectLinksInfo, [MarshalAs(UnmanagedType.Struct), Optional] object AcceptNewExternalData, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayWindowsInTaskbar, [MarshalAs(UnmanagedType.Struct), Optional] object DisplayScreentips, [MarshalAs(UnmanagedType.Struct), Optional] object CalendarType, [MarshalAs(UnmanagedType.Struct), Optional] object Use3DLook);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5213)]
        bool Undo([Optional, DefaultParameterValue(1)] int HowManyUndos);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2166)]
        bool SetAutoFilter([MarshalAs(UnmanagedType.Struct), Optional] object FieldName, [Optional, DefaultParameterValue(PjAutoFilterType.pjAutoFilterClear)] PjAutoFilterType FilterType, [MarshalAs(UnmanagedType.Struct), Optional] object Test1, [MarshalAs(UnmanagedType.Struct), Optional] object Criteria1, [MarshalAs(UnmanagedType.Struct), Optional] object Operation, [MarshalAs(UnmanagedType.Struct), Optional] object Test2, [MarshalAs(UnmanagedType.Struct), Optional] object Criteria2);
    }
}
