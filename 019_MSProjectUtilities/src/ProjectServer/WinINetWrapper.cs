using System;
using System.Runtime.InteropServices;
using System.Security;
using System.Text;

namespace MSProjectUtilities.ProjectServer
{
    /// <summary>
    /// Retrieves and manages WinINet cookies.
    /// </summary>
    /// <remarks>
    /// Sample usage:
    /// string strCookie = WinINetWrapper.GetCookie(url);
    /// </remarks>
    internal static class WinINetWrapper
    {
        /// <summary>
        /// Retrieves an IE cookie.
        /// </summary>
        /// <param name="url">The URL that the cookie is applicable for.</param>
        /// <returns>The cookie, or <c>null</c> if an error occurs.</returns>
        public static string GetCookie(String url)
        {
            //Determine the size of the cookie
            int datasize = 1024;
            // HttpOnly cookies are included because the flag below is passed, so session cookies
            // set by the server are returned too.
            StringBuilder cookieData = new StringBuilder(datasize);
            // The first call tries a 1024-character buffer; when the cookie is larger the call
            // fails and writes the required size into datasize.
            if (!NativeMethods.InternetGetCookieEx(url, null, cookieData, ref datasize, INTERNET_COOKIE_HTTPONLY, IntPtr.Zero))
            {
                // A negative size cannot be allocated, so this is treated as an error.
                if (datasize < 0)
                    return null;

                // Allocate stringbuilder large enough to hold the cookie
                cookieData = new StringBuilder(datasize);
                // The second attempt uses the reported size; a second failure returns null.
                if (!NativeMethods.InternetGetCookieEx(url, null, cookieData, ref datasize, INTERNET_COOKIE_HTTPONLY, IntPtr.Zero))
                    return null;
            }
            return cookieData.ToString();
        }

        private const int INTERNET_COOKIE_HTTPONLY = 0x00002000;
        private const int INTERNET_OPTION_SUPPRESS_BEHAVIOR = 81; // SDK HttpSendRequest() under caching.htm
        private const int INTERNET_SUPPRESS_COOKIE_PERSIST = 3; // SDK INTERNET_COOKIE_TYPE under caching.htm
        private const int INTERNET_SUPPRESS_COOKIE_PERSIST_RESET = 4; // SDK INTERNET_COOKIE_TYPE under caching.htm
        private const int INTERNET_OPTION_END_BROWSER_SESSION = 42; // MSDN

        /// <summary>
        /// Ends the browser session for this process, which drops session cookies so the next
        /// sign-in starts fresh.
        /// </summary>
        public static void ClearSession() => SetOption(INTERNET_OPTION_END_BROWSER_SESSION, null);

        /// <summary>
        /// Stops cookies from being persisted until SupressCookiePersistReset is called.
        /// </summary>
        public static bool SupressCookiePersist() => SetOption(INTERNET_OPTION_SUPPRESS_BEHAVIOR, INTERNET_SUPPRESS_COOKIE_PERSIST);

        public static bool SupressCookiePersistReset() => SetOption(INTERNET_OPTION_SUPPRESS_BEHAVIOR, INTERNET_SUPPRESS_COOKIE_PERSIST_RESET);

        /// <summary>
        /// A null option sends a null buffer of length zero, as the end-session option expects; a
        /// value is marshalled as a four-byte integer.
        /// </summary>
        private static bool SetOption(int settingCode, int? option)
        {
            IntPtr optionPtr = IntPtr.Zero;
            int optionSize = 0;

            if (option.HasValue)
            {
                // Allocate a buffer for the value we want to send.
                optionSize = sizeof(int);
                optionPtr = Marshal.AllocCoTaskMem(optionSize);
                Marshal.WriteInt32(optionPtr, option.Value);
            }

            // Handle zero applies the option to the whole process rather than to one connection.
            bool success = NativeMethods.InternetSetOption(0, settingCode, optionPtr, optionSize);

            // The buffer is freed whatever the native call returned, so nothing leaks on failure.
            if (optionPtr != IntPtr.Zero)
            {
                Marshal.FreeCoTaskMem(optionPtr);
            }
            return success;
        }

        private static class NativeMethods
        {
            /// <summary>
            /// Gets the cookies.
            /// </summary>
            [DllImport("wininet.dll", SetLastError = true, CharSet = CharSet.Unicode)]
            public static extern bool InternetGetCookieEx(
                string url,
                string cookieName,
                StringBuilder cookieData,
                ref int size,
                Int32 flags,
                IntPtr pReserved);

            [DllImport("wininet.dll", EntryPoint = "InternetSetOption", CharSet = CharSet.Unicode, SetLastError = true)]
            public static extern bool InternetSetOption(int hInternet, int dwOption, IntPtr lpBuffer, int dwBufferLength);
        }
    }
}
