/*
 * Checks that updates are found from a local folder and from the loopback service by comparing a
 * written build date with the 2024-07-03 build the fixture starts. WriteUpdatesFile writes the
 * JSON update description that both paths read.
 */
using System;
using System.IO;
using Xunit;

namespace CyraVik.Common.Tests
{
    public class UpdatesTests
    {
        const string UpdatesFile = "NoClickOnceElvaZaUpdateInfo.json";

        static string WriteUpdatesFile(string folder, string buildDate)
        {
            Directory.CreateDirectory(folder);
            // BuildDate is written month-day-year, so 08-15-2024 must read back as 15 August 2024,
            // as the first test asserts.
            File.WriteAllText(Path.Combine(folder, UpdatesFile),
                "{\"CurrentVersion\":\"4.2.0.0\",\"BuildDate\":\"" + buildDate + "\",\"DownloadZipFile\":\"ElvaZa_4_2_0_0.zip\",\"FileMap\":{\"ElvaZa.dll\":\"\"}}");
            return folder;
        }

        [Fact]
        public void ALocalUpdatesFile_IsReadAndANewerBuildIsOffered()
        {
            var app = AddInFixture.StartProjectAddIn();
            app.UpdateSettings.UpdateMethod = SSIUpdateMethod.Locally;
            app.UpdateSettings.LocalUpdatePath = WriteUpdatesFile(AddInFixture.TempFolder("local"), "08-15-2024");

            var info = app.CheckForUpdates();

            Assert.Equal("4.2.0.0", info.CurrentVersion);
            Assert.Equal(new DateTime(2024, 8, 15), info.BuildDate);
            Assert.Equal("", info.FileMap["ElvaZa.dll"]);
            // Offered because 2024-08-15 is later than the fixture's build date of 2024-07-03.
            Assert.True(app.AppUpdater.CheckIfUpdatesAreAvailable());
        }

        [Fact]
        public void AnUpdatesFileOfTheInstalledBuild_OffersNoUpdate()
        {
            var app = AddInFixture.StartProjectAddIn();
            app.UpdateSettings.UpdateMethod = SSIUpdateMethod.Locally;
            app.UpdateSettings.LocalUpdatePath = WriteUpdatesFile(AddInFixture.TempFolder("local"), "07-03-2024");

            Assert.False(app.AppUpdater.CheckIfUpdatesAreAvailable());
        }

        [Fact]
        public void OnlineUpdates_AreReadFromTheLocalStandIn_AndInstallIsRefusedWithoutSupport()
        {
            var served = AddInFixture.TempFolder("served");
            // The file goes under an ElvaZa subfolder of the served folder, where the online check
            // is expected to find it.
            WriteUpdatesFile(Path.Combine(served, "ElvaZa"), "08-15-2024");
            using (AddInFixture.StartServices(served, out _))
            {
                var app = AddInFixture.StartProjectAddIn();
                app.UpdateSettings.UpdateMethod = SSIUpdateMethod.Online;

                Assert.Equal("4.2.0.0", app.CheckForUpdates().CurrentVersion);

                // Reading the updates above works for the keyless add-in, but downloading them is
                // refused with the enrolment message.
                var install = app.DownloadUpdates();
                Assert.False(install.Item1);
                Assert.StartsWith("Updates can only be downloaded by users enrolled", install.Item2);
            }
        }
    }
}
