// Stands in for the MS Project interop assembly: application, selection, task and collection interfaces and enums (from 017).
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.MSProject
{
	[Guid("EE3D5840-BD84-11CF-B4C6-00A0C905437F")]
	public enum PjFieldType
	{
		pjTask,
		pjResource,
		pjProject,
	}

	[Guid("DB4765B0-2C5B-11D0-8FF5-00A0C903AACF")]
	public enum PjPoolOpen
	{
		pjPromptPool,
		pjPoolReadOnly,
		pjPoolReadWrite,
		pjPoolAndSharers,
		pjDoNotOpenPool,
	}

	[Guid("B8EBEA20-922E-11CF-982C-00AA00322803")]
	public enum PjSaveType
	{
		pjDoNotSave,
		pjSave,
		pjPromptSave,
	}

	[ComImport]
	[Guid("00020B01-0000-0000-C000-000000000046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public partial interface Projects : IEnumerable
	{
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new IEnumerator GetEnumerator();
	}

	[ComImport]
	[Guid("00020B18-0000-0000-C000-000000000046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public partial interface Selection
	{
		/// <summary>
		/// Selection in this stub exposes only Tasks, while the Project interop Selection also
		/// offers Resources, FieldIDList and other members.
		/// </summary>
		[DispId(1)]
		Tasks Tasks
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(1)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}
	}

	[ComImport]
	[Guid("00020B1B-0000-0000-C000-000000000046")]
	public partial interface Subprojects : IEnumerable
	{
		/// <summary>
		/// Subprojects here has only Count, while the interop collection also has an Item indexer
		/// for fetching a subproject.
		/// </summary>
		[DispId(65525)]
		int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(65525)]
			get;
		}
	}

	[ComImport]
	[Guid("000C0C3F-0000-0000-C000-000000000046")]
	[DefaultMember("UniqueID")]
	public partial interface Task
	{
		/// <summary>
		/// The stub Task carries just Finish, UniqueID and GetField, whereas the interop Task has
		/// many more fields, such as Name, Start and Duration, plus methods.
		/// </summary>
		[DispId(188743716)]
		dynamic Finish
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(188743716)]
			[return: MarshalAs(UnmanagedType.Struct)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(188743716)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Struct)]
			set;
		}

		[DispId(0)]
		int UniqueID
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(188743909)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetField([In] PjField FieldID);
	}

	[ComImport]
	[Guid("000C0C40-0000-0000-C000-000000000046")]
	public partial interface Tasks : IEnumerable
	{
		/// <summary>
		/// Tasks here has only this indexer, while the interop Tasks also provides Count and Add.
		/// </summary>
		[DispId(0)]
		Task this[[In][MarshalAs(UnmanagedType.Struct)] object Index]
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}
	}

	[ComImport]
	[Guid("00020B02-0000-0000-C000-000000000046")]
	[DefaultMember("Caption")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public partial interface Window
	{
		/// <summary>
		/// Only Caption is declared here, while the interop Window has further members such as
		/// Activate.
		/// </summary>
		[DispId(0)]
		string Caption
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0)]
			set;
		}
	}

	[ComImport]
	[Guid("5066D7C4-1ED7-48C4-ACE7-299E109D368C")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _EProjectApp2
	{
		[DispId(19)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void WindowActivate([MarshalAs(UnmanagedType.Interface)] Window activatedWindow);
	}

	[ComEventInterface(typeof(_EProjectApp2), typeof(_EProjectApp2))]
	public partial interface _EProjectApp2_Event
	{
		/// <summary>
		/// Only WindowActivate is declared, while the interop application event interface raises
		/// many more events.
		/// </summary>
		event _EProjectApp2_WindowActivateEventHandler WindowActivate;
	}

	public delegate void _EProjectApp2_WindowActivateEventHandler([MarshalAs(UnmanagedType.Interface)] Window activatedWindow);
	public delegate void _EProjectDoc_OpenEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
	public delegate void _EProjectDoc_BeforeCloseEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
	public delegate void _EProjectDoc_BeforeSaveEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
	public delegate void _EProjectDoc_BeforePrintEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
	public delegate void _EProjectDoc_CalculateEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
	public delegate void _EProjectDoc_ChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
	public delegate void _EProjectDoc_DeactivateEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);

	[ComImport]
	[Guid("00020AFF-0000-0000-C000-000000000046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[DefaultMember("Name")]
	public partial interface _MSProject
	{
		/// <summary>
		/// Only these members of the application object are stubbed, while the interop _MSProject
		/// declares many more properties and methods.
		/// </summary>
		[DispId(5000)]
		Projects Projects
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5000)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5000)]
			set;
		}

		[DispId(5032)]
		Selection ActiveSelection
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5032)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5032)]
			set;
		}

		[DispId(5002)]
		Project ActiveProject
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5002)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5002)]
			set;
		}

		[DispId(5003)]
		Window ActiveWindow
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5003)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5003)]
			set;
		}

		[DispId(0)]
		string Name
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0)]
			set;
		}

		[DispId(5157)]
		bool DisplayAlerts
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5157)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5157)]
			set;
		}

		[DispId(5045)]
		bool ScreenUpdating
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5045)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5045)]
			set;
		}

		[DispId(102)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		bool FileOpen(
			[Optional][MarshalAs(UnmanagedType.Struct)] object Name, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object ReadOnly, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Merge, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object TaskInformation, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Table, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Sheet, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object NoAuto, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object UserID, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object DatabasePassWord, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object FormatID, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Map, 
			[Optional][DefaultParameterValue(PjPoolOpen.pjPromptPool)] PjPoolOpen openPool, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Password, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object WriteResPassword, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object IgnoreReadOnlyRecommended, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object XMLName);

		[DispId(106)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		bool FileSave();

		[DispId(703)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		bool WindowHide([Optional][MarshalAs(UnmanagedType.Struct)] object Name);

		[DispId(1001)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		bool Macro([Optional][MarshalAs(UnmanagedType.Struct)] object Name);

		[DispId(2273)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		bool FileOpenEx(
			[Optional][MarshalAs(UnmanagedType.Struct)] object Name, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object ReadOnly, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Merge, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object TaskInformation, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Table, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Sheet, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object NoAuto, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object UserID, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object DatabasePassWord, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object FormatID, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Map, 
			[Optional][DefaultParameterValue(PjPoolOpen.pjPromptPool)] PjPoolOpen openPool, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object Password, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object WriteResPassword, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object IgnoreReadOnlyRecommended, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object XMLName, 
			[Optional][MarshalAs(UnmanagedType.Struct)] object DoNotLoadFromEnterprise);

		[DispId(2259)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		bool FileCloseEx([Optional][DefaultParameterValue(PjSaveType.pjPromptSave)] PjSaveType Save, [Optional][MarshalAs(UnmanagedType.Struct)] object NoAuto, [Optional][MarshalAs(UnmanagedType.Struct)] object CheckIn);

		[DispId(5219)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void OpenUndoTransaction([MarshalAs(UnmanagedType.BStr)] string Label, [Optional][MarshalAs(UnmanagedType.Struct)] object Guid);

		[DispId(5220)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void CloseUndoTransaction();
	}
}
