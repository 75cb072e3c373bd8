/*
 * Builds the form, then sets its language from the current culture so its bindings format numbers
 * and dates that way.
 */
using System.Globalization;
using System.Windows.Markup;

namespace CyraVik.Common.Forms.Views
{
    public partial class AldeTixUpdaterForm
    {
        public AldeTixUpdaterForm()
        {
            InitializeComponent();

            Language = XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.Name);
        }
    }
}
