using Newtonsoft.Json;
using Prism.Mvvm;
using CyraVik.Common.Settings;
using System;
using System.Collections.Generic;
using System.IO;

namespace TalteRo.RiskAssessments
{
    /// <summary>
    /// Named set of risk factor multipliers saved as JSON; Name and DirectoryLocation are excluded
    /// from the file, since the name becomes the file name.
    /// </summary>
    public class RiskFactorConfiguration : BindableBase, ISavableSettings, IResettable
    {
        private List<RiskFactorMultiplier> _riskFactorMultipliers;

        [JsonIgnore]
        public string Name { get; set; }
        [JsonIgnore]
        public string DirectoryLocation { get; set; }
        public List<RiskFactorMultiplier> RiskFactorMultipliers
        {
            get => _riskFactorMultipliers;
            set => SetProperty(ref _riskFactorMultipliers, value);
        }

        public event EventHandler AfterReset;

        public void ResetToDefault()
        {
        }

        public bool Save()
        {
            return false;
        }

        public bool SaveAs(string settingsName)
        {
            // Name is set before validation, so it changes even when the save fails.
            Name = settingsName;

            try
            {
                // Multiple pieces attempt to ensure that nothing strange can be given to the SaveAs func
                // or system and thus escape the designated directory to save to.
                if (!TryGetSafeSettingsFilePath(DirectoryLocation, settingsName, out string filePath))
                {
                    return false;
                }

                // Only RiskFactorMultipliers reaches the file.
                string fileToWrite = JsonConvert.SerializeObject(this, Formatting.Indented);
                File.WriteAllText(filePath, fileToWrite);

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public override string ToString()
        {
            if (string.IsNullOrWhiteSpace(Name))
            {
                return base.ToString();
            }

            return Name;
        }

        public static RiskFactorConfiguration Default()
        {
            var config = new RiskFactorConfiguration
            {
                Name = "Default"
            };

            // Best-case multipliers run from 0.5 to 0.9 and worst-case from 1.1 to 1.5, one pair
            // per factor ID; values are stored as strings.
            var multipliers = new List<RiskFactorMultiplier>
            {
                new RiskFactorMultiplier(){ RiskFactorID = "1", BestCaseMultiplier = "0.5", WorstCaseMultiplier = "1.1" },
                new RiskFactorMultiplier(){ RiskFactorID = "2", BestCaseMultiplier = "0.6", WorstCaseMultiplier = "1.2" },
                new RiskFactorMultiplier(){ RiskFactorID = "3", BestCaseMultiplier = "0.7", WorstCaseMultiplier = "1.3" },
                new RiskFactorMultiplier(){ RiskFactorID = "4", BestCaseMultiplier = "0.8", WorstCaseMultiplier = "1.4" },
                new RiskFactorMultiplier(){ RiskFactorID = "5", BestCaseMultiplier = "0.9", WorstCaseMultiplier = "1.5" }
            };

            config.RiskFactorMultipliers = multipliers;

            return config;
        }

        /// <summary>
        /// Attempts to return a copy of a file name that is safe, based on a passed in directory
        /// location and a desired file name to be used. This is <b>not</b> infallible and some 
        /// steps may need to be added if desired.
        /// </summary>
        /// <param name="directoryLocation">The base directory to use for the path.</param>
        /// <param name="settingsName">The desired file name to use.</param>
        /// <param name="filePath">The resulting file path.</param>
        /// <returns>True if no issues are found and the path is safe.</returns>
        private static bool TryGetSafeSettingsFilePath(string directoryLocation, string settingsName, out string filePath)
        {
            filePath = null;

            if (string.IsNullOrWhiteSpace(directoryLocation) || string.IsNullOrWhiteSpace(settingsName))
            {
                return false;
            }

            // Similar to GetSafeFileName(), but directly here to reject any invalid characters
            if (settingsName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
            {
                return false;
            }

            string fileName = settingsName + ".json";
            // A trailing separator makes the prefix check exact, so "C:\cfg" does not also match
            // "C:\cfg2\...".
            string normalizedDirectory = Path.GetFullPath(directoryLocation).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            string combinedPath = Path.GetFullPath(Path.Combine(directoryLocation, fileName));

            // The resolved path must sit inside the settings directory; the comparison ignores
            // case to match Windows paths.
            if (!combinedPath.StartsWith(normalizedDirectory, StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }

            filePath = combinedPath;
            return true;
        }
    }
}
