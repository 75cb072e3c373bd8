/*
 * Checks that ToString2 writes a combined flags value as its member names joined by a comma and a
 * space.
 */
using System.IO;
using CyraVik.WPF.Extended;
using Xunit;

namespace CyraVik.Shared.Tests
{
    public class HelperTests
    {
        [Fact]
        public void CombinedFlagsShowTheirNames()
        {
            Assert.Equal("ReadOnly, Hidden", (FileAttributes.ReadOnly | FileAttributes.Hidden).ToString2());
        }
    }
}
