/*
 * Checks the add-in's settings storage: JSON files under the Settings folder of its install
 * directory, and registry values that read back as the caller's default when never written.
 */
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;
using System.Collections.Generic;
using System.IO;
using Xunit;

namespace CyraVik.Common.Tests
{
    public class SettingsTests
    {
        [Fact]
        public void SavedSettings_AreListedAndReadBack()
        {
            var app = AddInFixture.StartProjectAddIn();
            var folder = Path.Combine(app.InstallDirectory, "Settings", "Test Settings");
            Directory.CreateDirectory(folder);
            var saved = new Dictionary<string, int> { ["Threshold"] = 44 };

            Assert.True(app.SaveSettingsJsonFile(saved, "Test Settings", "Mine"));

            // With a predicate, Assert.Single needs exactly one listed file named Mine.json, which
            // is the settings name plus .json.
            var file = Assert.Single(SSISettingsHelper.GetSettingFiles(folder), f => Path.GetFileName(f) == "Mine.json");
            Assert.Equal(44, SSISettingsHelper.GetSettings<Dictionary<string, int>>(file)["Threshold"]);
        }

        [Fact]
        public void ASettingsNameLeadingOutOfTheInstallFolder_IsRefused()
        {
            var app = AddInFixture.StartProjectAddIn();
            Directory.CreateDirectory(Path.Combine(app.InstallDirectory, "Settings", "Test Settings"));

            // The name ..\..\Escaped climbs from Settings\Test Settings back to the install folder
            // itself, so a save that were followed would create the Escaped.json checked for on
            // the next line.
            Assert.False(app.SaveSettingsJsonFile(new { A = 1 }, "Test Settings", Path.Combine("..", "..", "Escaped")));
            Assert.False(File.Exists(Path.Combine(app.InstallDirectory, "Escaped.json")));
        }

        [Fact]
        public void ASettingNeverSaved_ReadsAsItsDefault()
        {
            var app = AddInFixture.StartProjectAddIn();

            Assert.Null(RegistryHelper.GetRegistryKeyValue<string>(app.BaseRegistryPath, "NeverSaved", null));
            // A list default must come back with the same content for a subkey that was never
            // created, just as null comes back for the missing string value above.
            Assert.Equal(new List<string> { "Finish" }, RegistryHelper.GetRegistryKeyValue(app.BaseRegistryPath + @"\Never Saved", "Fields", new List<string> { "Finish" }));
        }
    }
}
