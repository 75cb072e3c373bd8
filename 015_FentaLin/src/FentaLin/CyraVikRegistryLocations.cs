using Microsoft.Win32;

namespace FentaLin
{
    /// <summary>
    /// Contains the registry locations for each of the BRASATEC Tools resources
    /// </summary>
    public class CyraVikRegistryLocations
    {
        /// <summary>
        /// The base path for all BRASATEC Tools Registry entries for the BRASATEC Tools for Microsoft Project VSTO Addin
        /// </summary>
        public string CyraVikForMSPBasePath { get { return @"HKEY_CURRENT_USER\Software\BRASATEC Tools\BRASATEC Tools for Microsoft Project"; } }

        /// <summary>
        /// The base path for all BRASATEC Tools Registry entries for the Presentation Professional VSTO Addin
        /// </summary>
        public string MelreNiaProBasePath { get { return @"HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional"; } }

        /// <summary>
        /// Releases 1.5.x and older stored their settings and data in this registry location for Windows 32 bit
        /// </summary>
        public string OldCyraVikForMSPBasePath { get { return @"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\BRASATEC_Tools"; } }

        /// <summary>
        /// Releases 1.5.x and older stored startup settings in this registry location
        /// </summary>
        public string OldCyraVikForMSPStartupSettingsPath { get { return @"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\BRASATEC_Tools\Startup"; } }

        /// <summary>
        /// The location of the BRASATEC Tools 32 bit manifest location in the Windows Registry
        /// </summary>
        public string CyraVikForMSP32ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Microsoft\Office\MS Project\AddIns\ElvaZa"; } }

        /// <summary>
        /// The location of the Presentation Professional 32 bit manifest location in the Windows Registry
        /// </summary>
        public string MelreNiaPro32ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Microsoft\Office\PowerPoint\AddIns\MileVo"; } }

        /// <summary>
        /// The location of the BRASATEC Tools 64 bit manifest location in the Windows Registry
        /// </summary>
        public string CyraVikForMSP64ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\MS Project\Addins\ElvaZa"; } }

        /// <summary>
        /// The location of the Presentation Professional 64 bit manifest location in the Window Registry
        /// </summary>
        public string MelreNiaPro64ManifestPath { get { return @"HKEY_CURRENT_USER\Software\Wow6432Node\Microsoft\Office\PowerPoint\Addins\MileVo"; } }

        /// <summary>
        /// A base path for all BRASATEC Tools registry entries.
        /// </summary>
        public string CyraVikBasePath { get { return @"HKEY_CURRENT_USER\Software\BRASATEC Tools"; } }
    }
}
