using MSProjectUtilities;

namespace MibeTra.ViewModels.Enterprise
{
    /// <summary>
    /// Viewmodel for the Enterprise Field Summary View
    /// </summary>
    public class EnterpriseFieldEntryViewModel : MSProjectViewModelBase
    {
        /// <summary>
        /// Constructor- creates a new instance of the <see cref="EnterpriseFieldEntryViewModel"/> class
        /// </summary>
        /// <param name="mspHelper">The <see cref="MSPHelper"/> object containing important 
        /// interactions with the open project</param>
        public EnterpriseFieldEntryViewModel(IMSPHelper mspHelper):base(mspHelper)
        {
        }
    }
}
