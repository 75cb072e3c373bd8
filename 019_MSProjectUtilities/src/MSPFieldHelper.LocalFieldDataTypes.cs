using System;
using MSP = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    /// <summary>
    /// Provides methods for handling MS Project field data.
    /// </summary>
    public partial class MSPFieldHelper : IMSPFieldHelper, IDisposable
    {
        /// <summary>
        /// Gets a MSPFieldDataType given a PjField enum value. 
        /// Used when processing Task Fields
        /// </summary>
        /// <param name="field">PjField enum value representing a Task Field</param>
        /// <returns>An instance of the MSPFieldDataType struct.</returns>
        public static MSPFieldDataType GetMSPLocalFieldDataType(MSP.PjField field)
        {
            MSPFieldDataType result;
            // Classification rests on the enum member's name text, so renaming or adding PjField
            // members can move a field into another category.
            string sField = field.ToString();

            if (sField.Contains("Text"))
            {
                result = MSPFieldDataType.Text;
            }
            else if (sField.Contains("Number"))
            {
                result = MSPFieldDataType.Number;
            }
            else if (sField.Contains("Flag"))
            {
                result = MSPFieldDataType.Flag;
            }
            else if (sField.Contains("Date"))
            {
                result = MSPFieldDataType.Date;
            }
            else if (sField.Contains("Duration") && !sField.Contains("Baseline"))
            {
                result = MSPFieldDataType.Duration;
            }
            else if (sField.Contains("OutlineCode"))
            {
                result = MSPFieldDataType.OutlineCode;
            }
            else if (sField.Contains("Start") && !sField.Contains("Baseline"))
            {
                result = MSPFieldDataType.Start;
            }
            else if (sField.Contains("Finish") && !sField.Contains("Baseline"))
            {
                result = MSPFieldDataType.Finish;
            }
            else if (sField.Contains("Cost") && !sField.Contains("Baseline"))
            {
                result = MSPFieldDataType.Cost;
            }
            else if (sField.Contains("Baseline") && sField.Contains("Start"))
            {
                result = MSPFieldDataType.BaselineStart;
            }
            else if (sField.Contains("Baseline") && sField.Contains("Finish"))
            {
                result = MSPFieldDataType.BaselineFinish;
            }
            else if (sField.Contains("Baseline") && sField.Contains("Duration"))
            {
                result = MSPFieldDataType.BaselineDuration;
            }
            else if (sField.Contains("Baseline") && sField.Contains("Cost"))
            {
                result = MSPFieldDataType.BaselineCost;
            }
            else if (sField.Contains("Baseline") && sField.Contains("Work"))
            {
                result = MSPFieldDataType.BaselineWork;
            }
            else
            {
                // Any name that matches none of the earlier checks lands here, including Work
                // fields without "Baseline".
                result = MSPFieldDataType.Misc;
            }

            return result;
        }

        /// <summary>
        /// Gets the maximum number of new (non-native) task fields given its type
        /// </summary>
        /// <param name="dataType">MSPFieldDataType struct with the field data type</param>
        /// <returns>An Int representing the maximum number of the new field </returns>
        public static int GetMSPLocalFieldLimit(MSPFieldDataType dataType)
        {
            int result;

            // Only Text, Number and Flag have their own limits; every other category, Misc
            // included, shares the default of ten.
            switch (dataType)
            {
                case MSPFieldDataType.Text:
                    // Text allows the most new fields, for example thirty text fields against
                    // twenty number fields.
                    result = 30;
                    break;
                case MSPFieldDataType.Number:
                    result = 20;
                    break;
                case MSPFieldDataType.Flag:
                    result = 20;
                    break;
                default:
                    result = 10;
                    break;
            }

            return result;
        }
    }
}
