using CyraVik.Common.FileServices;
using CyraVik.Common.Globalization;
using CyraVik.Common.TextServices;
using System.ComponentModel;
using Xunit;

namespace CyraVik.Common.Tests
{
    public class TextServicesTests
    {
        [Fact]
        public void TaskTypeConditions_CompareFieldTextIgnoringCase()
        {
            Assert.True("Level of Effort".EvaluateCondition(StringEvaluationCondition.Contains, "EFFORT"));
            Assert.False("Level of Effort".EvaluateCondition(StringEvaluationCondition.DoesNotContain, "effort"));
            Assert.True(((string)null).EvaluateCondition(StringEvaluationCondition.DoesNotEqual, "LOE"));
        }

        [Fact]
        public void EnumsShowTheirDescription()
        {
            Assert.Equal("Always (When CyraVik starts)", TypeDescriptor.GetConverter(typeof(SSIUpdateFrequency)).ConvertToString(SSIUpdateFrequency.Always));
            Assert.Equal("CyraVik for Microsoft Project", AldeTixName.SSI_Tools_For_MSProject.DescriptionAttr());
        }

        [Fact]
        public void ProjectNames_LoseFolderAndExtensionOnly()
        {
            Assert.Equal("Master Plan", FileHelper.GetFileNameWithoutExtension(@"C:\Plans\Master Plan.MPP", ".mpp"));
            Assert.Equal("Master.Plan", "Master.Plan".GetFileNameWithoutExtension("json"));
        }

        [Fact]
        public void StoredDates_AreRewrittenInUSForm()
        {
            Assert.Equal("07-03-2024", GlobalizationManager.ConvertDateToUSFormat("2024-07-03"));
            Assert.Equal("not a date", GlobalizationManager.ConvertDateToUSFormat("not a date"));
        }

        [Fact]
        public void Percents_ShowOnlyTheDecimalsNeeded()
        {
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-US");
            Assert.Equal("12.5%", 0.125.ToFlexiblePercent());
            Assert.Equal("50%", 50d.ToFlexiblePercent(false));
        }
    }
}
