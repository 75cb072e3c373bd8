/*
 * Bindable view model for one resource recorded in tracking data that does not match the current
 * project. It offers candidate replacements, a chosen replacement and an ignore flag.
 */
using MSProjectUtilities;
using Prism.Mvvm;
using TalteRo.ChangeTracking.Tasks;
using System.Collections.ObjectModel;

namespace TalteRo.ChangeTracking.Importing
{
    public class MismatchedResource : BindableBase
    {
        /// <summary>
        /// Starts as an empty collection, so bindings see a list before any candidates are added.
        /// </summary>
        private ObservableCollection<ReplacementResource> _possibleReplacements = new ObservableCollection<ReplacementResource>();
        private ReplacementResource _selectedReplacement;
        private bool _ignore;

        /// <summary>
        /// These three properties raise no change notification, unlike the ones below.
        /// </summary>
        public string RecordedResourceTrackingUID { get; set; }

        public string RecordedResourceName { get; set; }

        public MismatchedResourceReason MismatchReason { get; set; }

        public ObservableCollection<ReplacementResource> PossibleReplacements
        {
            get => _possibleReplacements;
            set => SetProperty(ref _possibleReplacements, value);
        }

        public ReplacementResource SelectedReplacement
        {
            get => _selectedReplacement;
            set => SetProperty(ref _selectedReplacement, value);
        }

        public bool Ignore
        {
            get => _ignore;
            set => SetProperty(ref _ignore, value);
        }
    }
}
