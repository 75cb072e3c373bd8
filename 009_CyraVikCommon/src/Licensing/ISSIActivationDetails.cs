/*
 * Activation result contract: an activated flag and a message.
 */
namespace CyraVik.Common.Licensing
{
	public interface ISSIActivationDetails
    {
        #region Properties

        bool activated { get; set; }
        string message { get; set; }

        #endregion Properties
    }
}
