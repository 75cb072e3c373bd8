/*
 * Models a tracked change that a user can accept, for subclasses that supply the short change
 * message and can override whether acceptance is allowed. The verbose message falls back to the
 * short one when no explicit text has been stored. Accepted raises change notification through the
 * Prism base class. ChangeNumber is the only property here that JSON and EPPlus export do not
 * ignore.
 */
using System.Linq;
using Newtonsoft.Json;
using OfficeOpenXml.Attributes;

namespace TalteRo.ChangeTracking
{
    public abstract class AcceptableTrackedChange : TrackedChange, IAcceptableTrackedChange
    {
        string _descriptiveChangeMessage;
        protected abstract string GetChangeMessage();

        [JsonIgnore]
        [EpplusIgnore]
        public string ChangeMessage
        {
            get
            {
                return GetChangeMessage();
            }
        }

        bool _accepted;

        [JsonIgnore]
        [EpplusIgnore]
        public bool Accepted
        {
            get
            {
                return _accepted;
            }
            set
            {
                // Prism's SetProperty assigns the value and raises PropertyChanged only when the
                // new value differs from the stored one.
                SetProperty(ref _accepted, value);
            }
        }

        [JsonIgnore]
        [EpplusIgnore]
        public AcceptableChangeType EventType { get; protected set; }
        public int ChangeNumber { get; set; }

        [JsonIgnore]
        [EpplusIgnore]
        public bool CanAccept
        {
            get
            {
                return GetCanAccept();
            }
        }

        [JsonIgnore]
        [EpplusIgnore]
        public string VerboseChangeMessage
        {
            get
            {
                return GetDescriptiveChangeMessage();
            }
            set
            {
                _descriptiveChangeMessage = value;
            }
        }

        /// <summary>
        /// Null or whitespace-only explicit text counts as unset, so the short message is rebuilt
        /// by the subclass on every read.
        /// </summary>
        private string GetDescriptiveChangeMessage()
        {
            if (!string.IsNullOrWhiteSpace(_descriptiveChangeMessage))
            {
                return _descriptiveChangeMessage;
            }

            return ChangeMessage;
        }

        protected virtual bool GetCanAccept()
        {
            return true;
        }

        /// <summary>
        /// A child is refused only when it depends on added items and at least one of them is not
        /// yet accepted; with two contingencies, one accepted and one not, the result is false.
        /// </summary>
        public static bool GetCanAcceptableChildAccept<T>(IAcceptableChildTrackedChange<T> child) where T : ITrackedPrjDataSheetRecord
        {
            if (child.IsContingentOnAddedItems)
            {
                if (child.Contingencies.Any(c => c.Accepted == false))
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
            else
            {
                return true;
            }
        }
    }
}
