/*
 * Bindable pairing of a subproject name with its abbreviation, with change notification on both
 * values.
 */
using Prism.Mvvm;

namespace MibeTra.Models
{
    public class SubprojectAbbreviationInfo: BindableBase
    {
        private string _subprojectName;

        public string SubprojectName
        {
            get
            {
                return _subprojectName;
            }
            set
            {
                SetProperty(ref _subprojectName, value);
            }
        }

        private string _subprojectAbbreviation;
        public string SubprojectAbbreviation
        {
            get
            {
                return _subprojectAbbreviation;
            }
            set
            {
                SetProperty(ref _subprojectAbbreviation, value);
            }
        }

        /// <summary>
        /// Both values start as empty strings rather than null, so bindings and string comparisons
        /// work before anything is assigned.
        /// </summary>
        public SubprojectAbbreviationInfo()
        {
            SubprojectName = string.Empty;
            SubprojectAbbreviation = string.Empty;
        }
    }
}
