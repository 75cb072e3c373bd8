/*
 * Shared base for IPMDAR view models, keeping the settings object in a bindable Settings property
 * that the constructor sets.
 */
using ElvaZa.IPMDAR.Settings;
using MSProjectUtilities;
using CyraVik.Common.Forms.ViewModels;

namespace ElvaZa.IPMDAR.ViewModels
{
    public class IPMDARViewModelBase : CommonViewModelBase
    {
        /// <summary>
        /// Not assigned in this class or its constructor.
        /// </summary>
        protected IMSPHelper _mspHelper;
        private I_IPMDAR_Settings _settings;
        public I_IPMDAR_Settings Settings
        {
            get => _settings;
            set => SetProperty(ref _settings, value);
        }

        public IPMDARViewModelBase(I_IPMDAR_Settings settings)
        {
            Settings = settings;
        }
    }
}
