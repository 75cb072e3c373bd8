/*
 * Builds query-string URLs for a licensing web service and fetches JSON from them. GetAPIData
 * downloads a URL's response text over TLS 1.2 and deserializes it with Json.NET into the
 * requested type. Both URL builders start from the base address in SSIWebsiteURL. The maintenance
 * check chains URL building, the fetch and a status-string comparison.
 */
using Newtonsoft.Json;
using CyraVik.Common.Licensing;
using CyraVik.Common.Updates;
using System;
using System.Linq;
using System.Net;

namespace CyraVik.Common.API
{
	public class SSIWebAPIService : ISSIWebAPIService
	{
		public string SSIWebsiteURL { get; } = SSIServiceAddresses.LicensingServiceURL;

		public T GetAPIData<T>(string apiUrl)
		{
			T apiObject;

			using (WebClient wc = new WebClient())
			{
				// The catch only rethrows, so network and JSON errors reach the caller unchanged.
				try
				{
					// ServicePointManager settings are process-wide, so this also applies TLS 1.2
					// to later requests elsewhere in the process.
					ServicePointManager.Expect100Continue = true;
					ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

					wc.Headers.Add("User-Agent", "SSI-Tools (+https://addins.example)");

					var jsonString = wc.DownloadString(apiUrl);

                    apiObject = JsonConvert.DeserializeObject<T>(jsonString);
				}
				catch (Exception)
				{
					throw;
				}
			}

			return apiObject;
		}

		public string CreateMaintananceAndSupportAPIUrl(string UserEmail, string LicenseKey)
		{
			return $"{SSIWebsiteURL}get_activation12.php?email={UserEmail}&license_key={LicenseKey}";
		}

		public string CreateLicensingAPIUrl(string UserEmail, string LicenseKeyValue, SSIProductID ProductID)
		{
			// Fills the instance identity from the current Windows user and domain.
			return CreateLicensingAPIUrl(UserEmail, LicenseKeyValue, ProductID, Environment.UserName, Environment.UserDomainName);
		}

		public string CreateLicensingAPIUrl(string UserEmail, string LicenseKeyValue, SSIProductID ProductID, string windowsUserName, string domainName)
		{
			var emailToUse = string.Empty;

			// Trial keys activate under the shared trial activation email, but the instance part
			// below still uses the caller's email.
			if (SSITrialHelper.IsKeyATrialKey(LicenseKeyValue))
			{
				emailToUse = SSITrialHelper.TrialKeyActivationEmail;
			}
			else
			{
				emailToUse = UserEmail;
			}

			var apiBaseUrl = $"{SSIWebsiteURL}" + $"?wc-api=software-api&request=activation";

			var email = $"&email={emailToUse.ToLower()}";

			var licenseKey = $"&license_key={LicenseKeyValue}";

			var productId = $"&product_id={ProductID.ToString()}";

			var instance = $"&instance={UserEmail}_{windowsUserName}_{domainName}";

			// The key is kept as given, and the product id is the enum member name such as
			// "MILEVO", because ToString ignores the Description attribute.
			return string.Concat(apiBaseUrl, email.ToLower(), licenseKey, productId, instance.ToLower());
		}

		/// <summary>
		/// Returns boolean indicating whether the user is enrolled in Maintanance and Support
		/// </summary>
		public bool CheckIfUserEnrolledInMaintananceAndSupport(string UserEmail, string LicenseKey)
		{
			var mntInfoApiUrl = CreateMaintananceAndSupportAPIUrl(UserEmail, LicenseKey);

			var mntDetails = GetAPIData<BRASATECMaintenanceAndSupportDetails>(mntInfoApiUrl);

			if (mntDetails != null)
			{
				//check if they are enrolled in maintanance and support
				if (mntDetails.Status == SSIMaintenanceAndSupportStatus.Activated.ToString())
				{
					return true;
				}
				
				return false;
			}
			
			return false;
		}
	}
}
