/*
 * WPF validation rule that accepts an entered number only when it names a non-summary task in the
 * active Project file. Null, non-numeric and negative input fail before Project is touched;
 * otherwise the task is looked up by index in the active project's task collection. For example
 * "12" passes if task 12 exists and is not a summary, while "-3" or "abc" fail at once. Any
 * exception from the lookup or from reading the task is reported as an invalid ID.
 */
using System;
using System.Globalization;
using System.Windows.Controls;
using Prism.Ioc;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Microsoft.Office.Interop.MSProject;

namespace MibeTra.ValidationRules
{
    public class NonSummaryTaskValidationRule : ValidationRule
    {
        public override ValidationResult Validate(object value, CultureInfo cultureInfo)
        {
            if (value == null)
            {
                return new ValidationResult(false, "Invalid ID entered");
            }


            if (!int.TryParse(value.ToString(), out int ID) || ID < 0)
            {
                return new ValidationResult(false, "Invalid ID entered");
            }

            IMSPApp _mspApplication = ContainerLocator.Container.Resolve<IMSPApp>();
            var project = _mspApplication.Application.ActiveProject;

            try
            {
                var task = project.Tasks[ID];

                if (task.Summary == false)
                {
                    return new ValidationResult(true, "");
                }
                else
                {
                    return new ValidationResult(false, "The ID entered be the ID of a Summary Task");
                }
            }
            catch (System.Exception)
            {
                return new ValidationResult(false, "Invalid ID entered");
            }
        }
    }
}
