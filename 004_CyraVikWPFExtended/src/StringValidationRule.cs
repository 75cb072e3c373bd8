/*
 * Validation rule that rejects null, empty or whitespace text. On rejection it also changes the
 * linked control's Placeholder to a message saying the field cannot be empty.
 */
using System.Globalization;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    public class StringValidationRule : ValidationRule
    {
        public BRASATECTextBoxPlaceHolder Control { get; }

        public StringValidationRule(BRASATECTextBoxPlaceHolder control) : base()
        {
            this.Control = control;
            // Runs on the value after conversion, just before it would be written to the source.
            ValidationStep = ValidationStep.ConvertedProposedValue; 
        }

        public override ValidationResult Validate(object value, CultureInfo cultureInfo)
        {
            // The placeholder change is never reverted here, so the control keeps the message
            // after later valid input.
            if (string.IsNullOrWhiteSpace(value as string))
            {
                Control.Placeholder = "This field cannot be empty...";
                return new ValidationResult(false, "This field cannot be empty");
            }

            else
                return new ValidationResult(true, null);
        }
    }
}
