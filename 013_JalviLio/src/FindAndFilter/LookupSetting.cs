/*
 * Holds, per project and field, the list of column headers that may identify that field, as
 * bindable properties that raise change notifications through Prism's SetProperty; LookupSettings
 * only groups several of them in a list.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Mvvm;
using System.Collections.Generic;

namespace JalviLio.FindAndFilter
{
    public partial class LookupSetting : BindableBase
    {
        private string _projectName;

        public string ProjectName
        {
            get { return _projectName; }
            set { SetProperty(ref _projectName, value); }
        }

        public IMSPField Field
        {
            get { return _field; }
            set { SetProperty(ref _field, value); }
        }

        private List<string> _headerPossibilities;
        public List<string> HeaderPossibilities
        {
            get { return _headerPossibilities; }
            set { SetProperty(ref _headerPossibilities, value); }
        }

    }

    public class LookupSettings
    {
        /// <summary>
        /// The empty constructor leaves Settings null until a caller assigns a list.
        /// </summary>
        public List<LookupSetting> Settings { get; set; }

        public LookupSettings()
        {

        }
    }
}
