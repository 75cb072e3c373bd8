using CyraVik.Common.ProgressIndication;
using MSProjectUtilities.MultiProject;

namespace TalteRo.MultiProject
{
    public partial class MasterProjectLinker
    {
        private readonly IProgressKeeper _progressKeeper;
        private readonly IMSPIntegratedProjectHelper _mph;
        private readonly IMultiProjectHandoffGeneral _handoffGeneral;

        private MasterProjectLinkerSettings _linkOptions;
        public MasterProjectLinkerSettings LinkOptions
        {
            get => _linkOptions;
            set => SetProperty(ref _linkOptions, value);
        }
    }
}
