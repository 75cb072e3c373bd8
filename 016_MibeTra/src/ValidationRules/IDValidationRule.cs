/*
 * WPF binding validation rule for an entered ID. Null input is rejected with "Invalid ID". For
 * anything else it parses the text, resolves the Project application from Prism's static
 * container, reads the first task of the active selection, and reports the value as valid.
 */
using System.Windows.Controls;

using Prism.Ioc;

using MSProjectUtilities;
using MSProjectUtilities.Fields;

namespace MibeTra.ValidationRules
{
    public class IDValidationRule : ValidationRule
    {
        public override ValidationResult Validate(object value, System.Globalization.CultureInfo cultureInfo)
        {
            if (value == null)
            {
                return new ValidationResult(false, "Invalid ID");
            }

            int.TryParse(value.ToString(), out int ID);

            IMSPApp _mspApplication = ContainerLocator.Container.Resolve<IMSPApp>();
            var tasks = _mspApplication.Application.ActiveSelection.Tasks;
            // Project's interop collections are 1-based, so index 1 is the first selected task; an
            // empty or missing selection gives null.
            var project = (tasks != null && tasks.Count > 0) ? tasks[1] : null;



            return new ValidationResult(true, "");
        }
    }
}
