using System;
using System.IO;
using Xunit;

namespace ElvaZa.Tests
{
    public partial class ElvaZaTests
    {
        /// <summary>
        /// Copy task and paste task catch a failed sound. A missing sound file throws inside PlaySound, where that catch
        /// is, and not on a thread of Mono's SoundPlayer, where it ends the host (the test host ignores such exceptions,
        /// so the ribbon's handlers pass either way).
        /// </summary>
        [Fact]
        public void MissingSoundThrowsToTheCallerOfPlaySound()
        {
            Assert.False(File.Exists(Path.Combine(AddIn.BRASATECApp.InstallDirectory, "Sounds", "Pop_02.wav")));
            Assert.ThrowsAny<Exception>(() => AddIn.PlaySound("Pop_02"));
        }
    }
}
