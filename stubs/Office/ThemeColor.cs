// Stands in for the Office type library's theme colour types (Microsoft.Office.Core), moved here from 007's CyraVik.LanviZo.Office.cs;
// TypeIdentifier kept as a comment: a referenced type carrying it is hidden from the compiler.
namespace Microsoft.Office.Core {
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // [TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoThemeColorSchemeIndex")]

    public enum MsoThemeColorSchemeIndex : int {

        msoThemeDark1 = 1,

        msoThemeLight1 = 2,

        msoThemeDark2 = 3,

        msoThemeLight2 = 4,

        msoThemeAccent1 = 5,

        msoThemeAccent2 = 6,

        msoThemeAccent3 = 7,

        msoThemeAccent4 = 8,

        msoThemeAccent5 = 9,

        msoThemeAccent6 = 10,

        msoThemeHyperlink = 11,

        msoThemeFollowedHyperlink = 12,
    }
    
    [ComImport()]
    [Guid("000C03A1-0000-0000-C000-000000000046")]
    // [TypeIdentifier()]
    [DefaultMember("RGB")]
    public interface ThemeColor : _IMsoDispObj {

        /// <summary>
        /// Application and Creator are redeclared with new so they keep the same DispIds as the
        /// base dispatch interface.
        /// </summary>
        [DispId(1610743808)]
        new object Application {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1610743808)]
            get;
        }

        [DispId(1610743809)]
        new int Creator {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743809)]
            get;
        }

        /// <summary>
        /// DispId 0 makes RGB the default member, matching DefaultMember on the interface.
        /// </summary>
        [DispId(0)]
        int RGB {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0)]
            get;

            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispId(0)]
            set;
        }

        [DispId(1)]
        object Parent {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1)]
            get;
        }

        [DispId(1610809347)]
        Microsoft.Office.Core.MsoThemeColorSchemeIndex ThemeColorSchemeIndex {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809347)]
            get;
        }
    }
    
    [ComImport()]
    [Guid("000C0300-0000-0000-C000-000000000046")]
    // [TypeIdentifier()]
    public interface _IMsoDispObj {

        [DispId(1610743808)]
        object Application {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1610743808)]
            get;
        }

        [DispId(1610743809)]
        int Creator {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743809)]
            get;
        }
    }
}
