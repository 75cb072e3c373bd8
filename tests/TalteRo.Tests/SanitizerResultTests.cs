using MSProjectUtilities;
using TalteRo.Sanitization;
using Xunit;

namespace TalteRo.Tests
{
    public class SanitizerResultTests : AddIn
    {
        public SanitizerResultTests() => Open("Renumbered.xml");

        /// <summary>
        /// Clearing baseline cost makes the sanitizer snapshot every task and compare each one again at the end
        /// (GetChangedTasks); nothing moves, so it reports success.
        /// </summary>
        [Fact]
        public void SanitizeSchedule_ComparesTheSnapshotsAndReportsSuccess()
        {
            var sanitizer = Resolve<IScheduleSanitizer>();
            sanitizer.SanitizerSettings.SanitizationOption = OperationOption.AllTasks;
            sanitizer.SanitizerSettings.ClearBaselineCost = true;

            var result = sanitizer.SanitizeSchedule();

            Assert.Equal(SanitizationResult.Success, result.Result);
            Assert.Empty(result.ChangedTasks);
        }
    }
}
