/*
 * Contract for a licenser bound to an IAldeTix app that activates keys for an email and requests
 * keys by email.
 */
using CyraVik.Common.Licensing;

namespace CyraVik.Common.Licensing
{
	public interface ISSILicenser
    {
        #region Properties

        IAldeTix SSIApp { get; set; }

        #endregion Properties

        #region Methods

        ISSIActivationDetails ActivateUser(string LicenseKeyValue, string UserEmail);

        bool RequestLicenseKeyByEmail();

        #endregion Methods
    }
}
