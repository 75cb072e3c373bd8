/*
 * Declares the sanitizer's state: a readonly IMSPHelper and a readonly list of IResetableMSPTask
 * entries.
 */
using MSProjectUtilities;
using MSProjectUtilities.Tasks;
using System.Collections.Generic;

namespace TalteRo.Sanitization
{
    public partial class ScheduleSanitizer
    {
        private readonly IMSPHelper _mspHelper;
        private readonly List<IResetableMSPTask> _savedTaskData;
    }
}
