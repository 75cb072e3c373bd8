/*
 * Base for dependencies whose link type and lag can be edited; it replaces a blank lag with a
 * zero-day lag whenever the lag's change notification fires.
 */
using Microsoft.Office.Interop.MSProject;
using TalteRo.ChangeTracking.Tasks;
using System;
using System.ComponentModel;

namespace TalteRo.ChangeTracking.Dependnecies
{
    public abstract class EditablePrjDependency : TrackedPrjDependency, IEditablePrjDependency
    {
        private string _currentLagString;

        /// <summary>
        /// Unlike the lag, the link type is a plain property that raises no change notification
        /// here.
        /// </summary>
        public PjTaskLinkType CurrentType { get; set; }

        public string CurrentLagString
        {
            get => _currentLagString;
            set => SetProperty(ref _currentLagString, value);
        }

        public EditablePrjDependency()
        {
            this.PropertyChanged += TrackedPrjDependency_PropertyChanged;
        }

        /// <summary>
        /// A null, empty or whitespace lag is replaced by "0d", since TimeSpan.Zero.Days is 0.
        /// </summary>
        private void TrackedPrjDependency_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(CurrentLagString))
            {
                // Unsubscribing first keeps the replacement assignment from re-entering this
                // handler.
                this.PropertyChanged -= TrackedPrjDependency_PropertyChanged;

                if (String.IsNullOrWhiteSpace(this.CurrentLagString))
                {
                    this.CurrentLagString = $"{TimeSpan.Zero.Days.ToString()}d";
                }

                this.PropertyChanged += TrackedPrjDependency_PropertyChanged;
            }
        }
    }
}
