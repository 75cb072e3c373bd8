using OfficeOpenXml.Attributes;
using Prism.Mvvm;

namespace TalteRo.MultiProject
{
    /// <summary>
    /// Holds the handoff code and which side of the handoff the underlying task is on; a task can
    /// be both giver and receiver.
    /// </summary>
    public abstract class HandoffBase : BindableBase
    {
        /// <summary>
        /// The full handoff code string.
        /// </summary>
        [EpplusTableColumn(Order = 1, Header = "Handoff Code")]
        public string HandoffCode { get; set; }

        /// <summary>
        /// Does the underlying task have the Giver handoff code?
        /// </summary>
        [EpplusTableColumn(Order = 3)]
        public bool Giver { get; set; }

        /// <summary>
        /// Does the underlying task have the Receiver handoff code?
        /// </summary>
        [EpplusTableColumn(Order = 4)]
        public bool Receiver { get; set; }

        /// <summary>
        /// Is this the type of handoff that has been named?
        /// </summary>
        /// <param name="type">One of the two properties within <see cref="HandoffType"/></param>
        /// <returns>True if the underlying task was either the giver or receiver, respectively. False if neither were that task.</returns>
        public bool IsHandoffType(HandoffType type)
        {
            // A task flagged as both giver and receiver returns true for either type.
            if ((type == HandoffType.Giver && Giver))
                return true;
            if (type == HandoffType.Receiver && Receiver)
                return true;
            // Any type other than Giver or Receiver also lands here and returns false.
            return false;
        }
    }
}
