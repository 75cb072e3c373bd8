/*
 * Contract for fetching a file from a URL or local path, returning success as a bool and reporting
 * percent progress by event and property.
 */
using System;

namespace CyraVik.Common.Files
{
	public interface ISSIFileDownloader : IDisposable
	{
		#region Events

		event EventHandler<int> DownloadProgressReported;

		#endregion Events

		#region Properties

		int DownloadProgressPercent { get; }

		#endregion Properties

		#region Methods

		bool DownloadFileLocally(string DownloadLocalPath, string DestinationPath);

		bool DownloadFileOnline(string DownloadUrl, string DownloadDestinationFullName, bool showProgressBar = false);

		#endregion Methods
	}
}
