/*
 * Code-behind constructors for the common dialog and page views, each of which loads its markup
 * through InitializeComponent. InputBox also subscribes to SelectAllTextEvent on the shared event
 * aggregator. Whoever publishes that event can then have the view focus its text box and select
 * all of its text, so typing replaces any preset text.
 */
using CyraVik.Common.Forms.Events;
using Prism.Events;
using Prism.Ioc;

namespace CyraVik.Common.Forms.Views
{
    public partial class InputBox
    {
        public InputBox()
        {
            // This must run before the subscription, because SelectAllText uses txtUserInput,
            // which only exists once the markup has loaded.
            InitializeComponent();
            // The view model publishes this once the dialog has its input, so a preset text is replaced by typing.
            ContainerLocator.Container.Resolve<IEventAggregator>().GetEvent<SelectAllTextEvent>().Subscribe(SelectAllText);
        }

        /// <summary>
        /// Subscribe is called with no thread option, so this runs on the publisher's thread. Focus
        /// comes first, so the selection is made in the box that has the keyboard.
        /// </summary>
        void SelectAllText()
        {
            txtUserInput.Focus();
            txtUserInput.SelectAll();
        }
    }

    public partial class FloatingProgressBar { public FloatingProgressBar() { InitializeComponent(); } }

    public partial class MemoryYesNo { public MemoryYesNo() { InitializeComponent(); } }

    public partial class SSIQuickUpdateAsker { public SSIQuickUpdateAsker() { InitializeComponent(); } }

    public partial class DataSourceImporter { public DataSourceImporter() { InitializeComponent(); } }

    public partial class SSIWelcomePage { public SSIWelcomePage() { InitializeComponent(); } }

    public partial class SSIEnterLicenseKeyPage { public SSIEnterLicenseKeyPage() { InitializeComponent(); } }

    public partial class SSIEnterLicenseKeyForm { public SSIEnterLicenseKeyForm() { InitializeComponent(); } }

    public partial class SSIStartupSuccessPage { public SSIStartupSuccessPage() { InitializeComponent(); } }
}
