/*
 * Gives the server file browser an IMSPHelper field that is not readonly, so it can be reassigned
 * after construction.
 */
using MSProjectUtilities;

namespace MibeTra.Models
{
    public partial class ProjectServerFileBrowser
    {
        private IMSPHelper _mspHelper;
    }
}
