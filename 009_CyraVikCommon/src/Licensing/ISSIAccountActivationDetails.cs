/*
 * Adds a status string to the activated flag and message.
 */
namespace CyraVik.Common.Licensing
{
	public interface ISSIAccountActivationDetails : ISSIActivationDetails
    {
        #region Properties

        string status { get; set; }

        #endregion Properties
    }
}
