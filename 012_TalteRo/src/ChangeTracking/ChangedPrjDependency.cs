/*
 * Represents a tracked dependency whose link type or lag differs between two snapshots, keeping
 * the old values as the original pair and the new ones as the current pair. The factory methods
 * build it from two DependencyInfo records, and the first one resolves the linked task's tracking
 * ID through the project before delegating to the second. A property-changed handler replaces a
 * blank original lag with "0", and the change message reports only the current type and lag. The
 * JsonProperty attributes let the originals round-trip through Json.NET despite their private
 * setters.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Tasks;
using System;
using System.ComponentModel;

namespace TalteRo.ChangeTracking
{
    public class ChangedPrjDependency : EditablePrjDependency
    {
        [JsonProperty]
        public PjTaskLinkType OriginalType { get; private set; }

        private string _originalLagString;
        [JsonProperty]
        public string OriginalLagString
        {
            get => _originalLagString;
            private set => SetProperty(ref _originalLagString, value);
        }

        /// <summary>
        /// Recomputed on every read, so it follows later edits to the current type or lag.
        /// </summary>
        [JsonIgnore]
        public bool IsDifferentFromOriginalValues
        {
            get => GetIsDifferent();
        }

        private bool GetIsDifferent()
        {
            // Lags are compared as exact strings, so two lags written differently count as a
            // change even if they mean the same duration.
            if(CurrentType == OriginalType && OriginalLagString == CurrentLagString )
            {
                return false;
            }
            return true;
        }


        /// <summary>
        /// Json.NET calls this constructor when deserializing and matches its parameters to the
        /// stored properties by name.
        /// </summary>
        [JsonConstructor]
        public ChangedPrjDependency(int nativeUniqueID, string trackingUniqueID, MSPDependencyDirection direction, Microsoft.Office.Interop.MSProject.PjTaskLinkType originalType, string originalLagString)
        {
            NativeUniqueID = nativeUniqueID;
            TrackingUniqueID = trackingUniqueID;
            Direction = direction;
            OriginalType = originalType;
            OriginalLagString = originalLagString;
            // These three classification values are fixed here, so every instance reports itself
            // as a changed dependency.
            ChangeType = TrackedChangeType.Changed;
            NodeType = TrackedChangeNodeType.Dependency;
            EventType = AcceptableChangeType.ChangedDependency;

            // Subscribing after OriginalLagString is assigned means the value passed in here is
            // stored as given and is not run through the blank-lag guard.
            PropertyChanged += ChangedPrjDependency_PropertyChanged;
        }

        private void ChangedPrjDependency_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if(e.PropertyName == nameof(OriginalLagString))
            {
                // Unsubscribing first stops the assignment of "0" from raising this handler again
                // and recursing.
                PropertyChanged -= ChangedPrjDependency_PropertyChanged;
                //GUARD: Null LagString
                if (string.IsNullOrWhiteSpace(OriginalLagString))
                {
                    OriginalLagString = 0.ToString();
                }
                PropertyChanged += ChangedPrjDependency_PropertyChanged;
            }
        }


        protected override string GetChangeMessage()
        {
            var msg = $"CHANGED {Direction} {TrackingUniqueID} " +
                $"to {MSPDependencyUtilities.CombineDependencyTypeAndLagString(CurrentType, GetFixedLagString(CurrentLagString))}";

            return msg;
        }

        /// <summary>
        /// Looks up the task by the new record's UID and reads its tracking ID from the given
        /// field, then builds the dependency from that ID.
        /// </summary>
        internal static ChangedPrjDependency FromDependencyInfo(DependencyInfo oldDepInfo, DependencyInfo newDepInfo, IEditablePrjTask parent, Microsoft.Office.Interop.MSProject.Project prj, Microsoft.Office.Interop.MSProject.PjField trackingUIDField, MSPDependencyDirection depDir)
        {
            var tr_uid = Recording.BRASATECChangeRecorder2.GetTrackingUniqueID(prj.Tasks.UniqueID[newDepInfo.UID], trackingUIDField);
            return FromDependencyInfo(oldDepInfo, newDepInfo, parent, tr_uid, depDir);
        }

        internal static ChangedPrjDependency FromDependencyInfo(DependencyInfo oldDepInfo, DependencyInfo newDepInfo, IEditablePrjTask parent, string trackingUID, MSPDependencyDirection depDir)
        {
            // The old record supplies the original type and lag and the new record supplies the
            // UID and current values, so a type change from FS to SS yields OriginalType FS and
            // CurrentType SS.
            return new ChangedPrjDependency(newDepInfo.UID, trackingUID, depDir, oldDepInfo.Type,oldDepInfo.LagString)
            {
                Parent = parent,
                CurrentLagString = newDepInfo.LagString,
                CurrentType = newDepInfo.Type
            };
        }
    }
}
