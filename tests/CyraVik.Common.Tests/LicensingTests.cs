/*
 * Checks that a freshly started add-in with no key is refused, and that a key the loopback licence
 * service does not accept is neither stored nor lets the add-in be used.
 */
using Xunit;

namespace CyraVik.Common.Tests
{
    public class LicensingTests
    {
        [Fact]
        public void WithNoKeyAndNoTrial_TheAddInIsNotOkayToUse()
        {
            var app = AddInFixture.StartProjectAddIn();

            var result = app.IsSSIAppOkayToUse();

            Assert.False(result.Item1);
            Assert.StartsWith("You must enter a license key", result.Item2);
        }

        [Fact]
        public void AKeyTheLicenceServiceRefuses_IsNotStored()
        {
            // The prefix is discarded; the call matters for the registry addresses it writes and
            // for the service it returns, which is disposed when the block ends.
            using (AddInFixture.StartServices(AddInFixture.TempFolder("updates"), out _))
            {
                var app = AddInFixture.StartProjectAddIn();

                var details = app.ActivateUser("ABCD-1234-EFGH", "user@example.com");

                Assert.False(details.activated);
                Assert.Equal(string.Empty, app.UserInfo.LicenseKey);
                Assert.False(app.IsSSIAppOkayToUse().Item1);
            }
        }
    }
}
