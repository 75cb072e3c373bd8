using CyraVik.Common.Forms.Views;
using CyraVik.Common.TextServices;
using CyraVik.Common.Updates;
using Prism.Services.Dialogs;
using System;

namespace CyraVik.Common.Forms.Utilities
{
    /// <summary>
    /// Asks through the "SSIQuickUpdateAsker" dialog whether to download the newest version; Yes or No,
    /// None when the dialog closes without an answer.
    /// </summary>
    public static class BRASATECUpdateAsker
    {
        public static ButtonResult Show(AldeTixName appName, BRASATECUpdateInfo updateInfo, IntPtr windowHandle)
        {
            var answer = ButtonResult.None;
            var parameters = new DialogParameters();
            parameters.Add("AppName", appName.DescriptionAttr());
            parameters.Add("UpdateInfo", updateInfo);

            ViewHelper.ShowDialogWindowCenter(windowHandle, "SSIQuickUpdateAsker", parameters, dialogResult => answer = dialogResult.Result, true);

            return answer;
        }
    }
}
