/*
 * A window Prism can host dialogs in, keeping the dialog's result in Result.
 */
using Prism.Services.Dialogs;
using System.Windows;

namespace CyraVik.Common.Forms.Views
{
    public partial class DialogShell : Window, IDialogWindow
    {
        public DialogShell()
        {
            InitializeComponent();
        }

        public IDialogResult Result { get; set; }
    }
}
