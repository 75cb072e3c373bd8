/*
 * Contract for building licensing and maintenance URLs from an email and license key, fetching
 * typed data from a URL, and checking maintenance enrollment.
 */
using CyraVik.Common.Licensing;
using CyraVik.Common.Updates;

namespace CyraVik.Common.API
{
    public interface ISSIWebAPIService
	{
		#region Properties

		string SSIWebsiteURL { get; }

		#endregion Properties

		#region Methods

		T GetAPIData<T>(string apiUrl);

		string CreateMaintananceAndSupportAPIUrl(string UserEmail, string LicenseKey);

		string CreateLicensingAPIUrl(string UserEmail, string LicenseKeyValue, SSIProductID ProductI);

		bool CheckIfUserEnrolledInMaintananceAndSupport(string UserEmail, string LicenseKey);

		#endregion Methods
	}
}
