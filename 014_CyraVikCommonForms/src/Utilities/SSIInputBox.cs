/*
 * Shows the "InputBox" dialog through ViewHelper and returns what the user typed. The title,
 * prompt, default text, disallowed characters and empty-input flag go to the dialog as named
 * parameters. The callback copies the "UserInput" parameter into the result only when the dialog
 * closes with OK.
 */
using Prism.Ioc;
using Prism.Regions;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.Views;
using System;

namespace CyraVik.Common.Forms.Utilities
{
    public static class SSIInputBox
    {
        public static SSIInputBoxResult Show(string title, string prompt, string defaultInput = null, char[] illegalCharacters = null, bool allowEmptyInput = false)
        {
            // Keeps its constructed values unless the callback sees ButtonResult.OK, so Cancel or
            // closing the window leaves OK and UserInput as created here.
            SSIInputBoxResult output = new SSIInputBoxResult();
            DialogParameters parameters = new DialogParameters();
            parameters.Add("Title", title);
            parameters.Add("Prompt", prompt);
            parameters.Add("UserInput", defaultInput);
            parameters.Add("IllegalCharacters", illegalCharacters);
            parameters.Add("AllowEmptyInput", allowEmptyInput);

            ViewHelper.ShowDialogWindowCenter(IntPtr.Zero, "InputBox", parameters, dialogResult =>
            {
                if(dialogResult.Result == ButtonResult.OK)
                {
                    output.OK = true;
                    output.UserInput = dialogResult.Parameters.GetValue<String>("UserInput");
                }
            },true);

            return output;
        }
    }
}
