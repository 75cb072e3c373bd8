// Stands in for the Project Online sign-in window: a sign-in service is not rebuilt here.
using System;

namespace MSProjectUtilities.ProjectServer
{
    /// <summary>
    /// Project Online sign-in (plain stand-in: no sign-in window): hands back the cookie that an earlier
    /// sign-in left for the site, read through WinINet.
    /// </summary>
    internal static class WebLogin
    {
        public static string GetWebLoginCookie(Uri siteUri) => WinINetWrapper.GetCookie(siteUri.GetLeftPart(UriPartial.Authority));
    }
}
