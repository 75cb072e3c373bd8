/*
 * A WPF binding validation rule that rejects a null value and any value whose text contains one of
 * IllegalCharacters, and accepts all else, including empty text. IllegalCharacters raises
 * PropertyChanged on every assignment.
 */
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Controls;

namespace CyraVik.Common.Forms.ViewModels
{
    public class InputValidationRule : ValidationRule
    {
        private char[] _illegalCharacters;

        public event PropertyChangedEventHandler PropertyChanged;

        public char[] IllegalCharacters
        {
            get { return _illegalCharacters; }
            set
            {
                _illegalCharacters = value;
                OnPropertyChanged(nameof(IllegalCharacters));
            }
        }

        protected void OnPropertyChanged([CallerMemberName] string name = null)
        {
            this.PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }

        /// <summary>
        /// Example: with IllegalCharacters '*', "a*b" fails and "" passes; with IllegalCharacters
        /// null, only a null value fails.
        /// </summary>
        public override ValidationResult Validate(object value, CultureInfo cultureInfo)
        {
            var userInput = string.Empty;

            if (value == null)
            {
                return new ValidationResult(false, "Please enter a proper value.");
            }

            userInput = value.ToString();
            if (IllegalCharacters != null && IllegalCharacters.Any(x => userInput.Contains(x)))
            {
                return new ValidationResult(false, "The input provided contains illegal characters.");
            }

            return new ValidationResult(true, null);
        }
    }
}
