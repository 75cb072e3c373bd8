/*
 * Finds the installed add-ins' files on disk. A manifest path comes from a registry Manifest
 * value, checked in four places, or else from a default under the per-user local application data
 * folder. GetBaseDirectory then cuts that manifest path back to the add-in's base folder. The
 * Are…FilesOnCurrentMachine checks search that base folder and its versioned "Application Files"
 * subfolders for known file names, and the bundle and package checks combine those results. Every
 * member is static, and the folder-path properties redo the registry and disk reads on each
 * access.
 */
using Microsoft.Win32;
using CyraVik.Common.Logging;
using CyraVik.Common.Registry;
using CyraVik.Common.Updates;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Interop;

namespace CyraVik.Common.Files
{
	#region Methods

	public class SSIFileHelper
	{
		#region Properties

		public static string OldCyraVikDefaultPath = $"C:\\Users\\Public\\SSI_Tools"; // used to be default location

		/// <summary>
		/// Per-user default root; both the default manifest path and the base-folder fallbacks are
		/// built under it.
		/// </summary>
		public static string CyraVikDefaultPath = $"{Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)}\\SSI_Tools"; // new default for all apps

		public static string CyraVikBaseDirectoryName { get; } = @"SSI_Tools";

		public static string ElvaZaVSTOFileName { get; } = @"ElvaZa.vsto";

		public static string ElvaZaDLLName { get; } = @"ElvaZa.dll";

		public static string CyraVikForMSPMPPFileName { get; } = @"SSI_Tools.mpp";

		/// <summary>
		/// Computed on every read, so each access reads the registry and may scan the disk.
		/// </summary>
		public static string ElvaZaDirectoryPath => GetSSIAddinBaseInstallDirectoryPath(AldeTixName.SSI_Tools_For_MSProject);

		public static string JalviLioDirectoryPath => GetSSIAddinBaseInstallDirectoryPath(AldeTixName.SSI_Tools_For_MSExcel);

		public static string MelreNiaProDirectoryPath => GetSSIAddinBaseInstallDirectoryPath(AldeTixName.SSI_Presentation_Pro);

		public static string MelreNiaProVSTOFileName { get; } = $@"MileVo.vsto";

		public static string MelreNiaProDirectoryName { get; } = $@"SSI_PresentationPro";

		public static string MelreNiaProDLLName { get; } = $@"MileVo.dll";

		public static string JalviLioVSTOFileName { get; } = $@"JalviLio.vsto";

		public static string JalviLioXLAMFileName { get; } = $@"SSI_ToolsForExcel.xlam";

		public static string JalviLioDirectoryName { get; } = $@"SSI_ExcelTools";


		public static string JalvelinPEPackageTextFileName{ get; } = $@"JalvelinPackage.txt";
		#endregion Properties

		#region Methods

		#region Static Methods

		/// <summary>
		/// Indicates whether any of the CyraVik for MS Project add-in files
		/// can be found in its install directory.
		/// </summary>
		public static bool AreElvaZaFilesOnCurrentMachine()
		{
			// The four checks run in order and the first file found ends the search; a missing
			// folder only makes a check false.
			var ElvaZaDirPath = GetSSIAddinBaseInstallDirectoryPath(AldeTixName.SSI_Tools_For_MSProject);

			//look in each sub dir in Application Files folder for dll
			if (DoesSSIAddInFileExist(ElvaZaDirPath, true, $"{ElvaZaDLLName}"))
			{
				return true;
			}

			//look in each sub dir in Application Files folder for vsto
			if (DoesSSIAddInFileExist(ElvaZaDirPath, true, $"{ElvaZaVSTOFileName}"))
			{
				return true;
			}

			//look in base dir for vsto
			if (DoesSSIAddInFileExist(ElvaZaDirPath, false, $"{ElvaZaVSTOFileName}"))
			{
				return true;
			}

			//look in base dir for mpp
			if (DoesSSIAddInFileExist(ElvaZaDirPath, false, $"{CyraVikForMSPMPPFileName}"))
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Indicates whether any of the Presentation Pro add-in files
		/// can be found in its install directory.
		/// </summary>
		public static bool AreMelreNiaProFilesOnCurrentMachine()
		{
			// Only the dll and vsto names are tried here; there is no third file type as for the
			// other two add-ins.
			var PresentationProDirPath = GetSSIAddinBaseInstallDirectoryPath(AldeTixName.SSI_Presentation_Pro);

			//look in each sub dir in Application Files folder for dll
			if (DoesSSIAddInFileExist(PresentationProDirPath, true, $"{MelreNiaProDLLName}"))
			{
				return true;
			}

			//look in each sub dir in Application Files folder for vsto
			if (DoesSSIAddInFileExist(PresentationProDirPath, true, $"{MelreNiaProVSTOFileName}"))
			{
				return true;
			}

			//look in base dir for vsto
			if (DoesSSIAddInFileExist(PresentationProDirPath, false, $"{MelreNiaProVSTOFileName}"))
			{
				return true;
			}
			
			return false;
		}

		/// <summary>
		/// Indicates whether any of the CyraVik for MS Excel add-in files
		/// can be found in its install directory.
		/// </summary>
		public static bool AreCyraVikForExcelFilesOnCurrentMachine()
		{
			var ExcelToolsDirPath = GetSSIAddinBaseInstallDirectoryPath(AldeTixName.SSI_Tools_For_MSExcel);

			//look in each sub dir in Application Files folder for dll
			if (DoesSSIAddInFileExist(ExcelToolsDirPath, true, "JalviLio.dll"))
			{
				return true;
			}

			//look in each sub dir in Application Files folder for vsto
			if (DoesSSIAddInFileExist(ExcelToolsDirPath, true, $"{JalviLioVSTOFileName}"))
			{
				return true;
			}

			//look in base dir for vsto
			if (DoesSSIAddInFileExist(ExcelToolsDirPath, false, $"{JalviLioVSTOFileName}"))
			{
				return true;
			}

			//look in base dir for xlam
			if (DoesSSIAddInFileExist(ExcelToolsDirPath, false, $"{JalviLioXLAMFileName}"))
			{
				return true;
			}
			
			return false;
		}

		/// <summary>
		/// When lookInApplicationFilesDir is set, searches only the direct subfolders of
		/// "Application Files", one level deep; otherwise it searches the folder itself. An
		/// "Application Files" folder without subfolders gives false. Errors from GetDirectories or
		/// GetFiles, such as denied access, are not caught.
		/// </summary>
		private static bool DoesSSIAddInFileExist(string addInDirectoryPath, bool lookInApplicationFilesDir, string fileNameWithExtenstion)
		{
			DirectoryInfo addInDir;

			if (lookInApplicationFilesDir)
			{
				addInDir = new DirectoryInfo(Path.Combine(addInDirectoryPath, "Application Files"));
			}
			else
			{
				addInDir = new DirectoryInfo(addInDirectoryPath);
			}

			if (!addInDir.Exists)
			{
				return false;
			}

			if (lookInApplicationFilesDir)
			{
				var versionDirInfos = addInDir.GetDirectories();

				if (versionDirInfos.Length == 0)
				{
					return false;
				}
				else
				{
					foreach (var versionDirInfo in versionDirInfos)
					{
						if (DoesFileExistInDirectory(versionDirInfo, fileNameWithExtenstion))
						{
							return true;
						}
					}
				}
			}
			else // look in directory
			{
				if (DoesFileExistInDirectory(addInDir, fileNameWithExtenstion))
				{
					return true;
				}
			}

			return false;
		}

		private static bool DoesFileExistInDirectory(DirectoryInfo di, string fileNameWithExtension)
		{
			var fileInfos = di.GetFiles();

			foreach (var fileInfo in fileInfos)
			{
				// The match ignores case, so "ELVAZA.DLL" matches "ElvaZa.dll".
				if (fileInfo.Name.Equals(fileNameWithExtension, StringComparison.OrdinalIgnoreCase))
				{
					return true;
				}
			}

			return false;
		}

		public static bool IsJalvelinPackageFileOnCurrentMachine()
		{
			// The package marker text file sits directly in the MS Project add-in's base folder.
			var packageFilePath = Path.Combine(GetSSIAddinBaseInstallDirectoryPath(AldeTixName.SSI_Tools_For_MSProject), SSIFileHelper.JalvelinPEPackageTextFileName);
			return File.Exists(packageFilePath);
		}

		public static string GetSSIVstoFileName(AldeTixName appName)
		{
			switch (appName)
			{
				case AldeTixName.SSI_Tools_For_MSProject:
					return ElvaZaVSTOFileName;

				case AldeTixName.SSI_Tools_For_MSExcel:
					return JalviLioVSTOFileName;

				case AldeTixName.SSI_Presentation_Pro:
					return MelreNiaProVSTOFileName;
			}

			// Unknown values give an empty string, whereas GetAddInDirectoryName and
			// GetAddInVSTOFileName give null.
			return string.Empty;
		}

		public static string GetAddInManifestPath(AldeTixName appName)
		{
			var addInPath = string.Empty;

			//first we look in registry
			try
			{
				addInPath = GetAddInPathInRegistry(appName);

				if (!string.IsNullOrWhiteSpace(addInPath))
				{
					addInPath = addInPath.Replace("file:///", string.Empty);
					addInPath = addInPath.Replace(@"file:\\\", string.Empty);
					addInPath = addInPath.Replace(@"|vstolocal", string.Empty);
					addInPath = Path.GetFullPath(addInPath);
				}
				else //if nothing, we go to default spot
				{
					addInPath = GetDefaultAddInManifestPath(appName);
				}
			}
			catch (Exception)
			{
				// Any failure, whether from the registry read or from GetFullPath on a malformed
				// value, falls back to the default location instead of throwing.
				addInPath = GetDefaultAddInManifestPath(appName);
			}

			return addInPath;
		}

		private static string GetAddInPathInRegistry(AldeTixName appName)
		{
			// Lookup order: 32-bit current user, 32-bit machine, 64-bit current user, 64-bit
			// machine. The first non-blank Manifest value wins, and if every value is blank the
			// result is an empty string.
			var regPath = RegistryHelper.GetRegistryKeyValue<string>(GetAppManifestRegistryPath(appName,true,true), "Manifest", string.Empty);

			if(string.IsNullOrWhiteSpace(regPath))
			{
				regPath = RegistryHelper.GetRegistryKeyValue<string>(GetAppManifestRegistryPath(appName,true,false), "Manifest", string.Empty);
			}
			else
			{
				return regPath;
			}

			if (string.IsNullOrWhiteSpace(regPath))
			{
				regPath = RegistryHelper.GetRegistryKeyValue<string>(GetAppManifestRegistryPath(appName, false,true), "Manifest", string.Empty);
			}
			else
			{
				return regPath;
			}

			if (string.IsNullOrWhiteSpace(regPath))
			{
				regPath = RegistryHelper.GetRegistryKeyValue<string>(GetAppManifestRegistryPath(appName, false, false), "Manifest", string.Empty);
			}
			else
			{
				return regPath;
			}

			return regPath;
		}


		private static string GetDefaultAddInManifestPath(AldeTixName appName)
		{
			// For MS Project this is <LocalAppData>\SSI_Tools\SSI_Tools\Application Files, since
			// the default root already ends in SSI_Tools and the directory name is SSI_Tools
			// again.
			var addInParentPath = Path.Combine(CyraVikDefaultPath, GetAddInDirectoryName(appName), "Application Files");

			var d = new DirectoryInfo(addInParentPath);

			if(!d.Exists)
			{
				// Without this folder, or with no subfolder in it, the returned path sits directly
				// under Application Files and need not exist.
				return Path.Combine(addInParentPath, GetAddInVSTOFileName(appName));
			}

			// "Highest" here means the newest creation time, not a version-number order.
			var highestVersionDir = d.GetDirectories().OrderByDescending(x => x.CreationTimeUtc).FirstOrDefault();

			if(highestVersionDir == null)
			{
				return Path.Combine(addInParentPath, GetAddInVSTOFileName(appName));
			}
			else
			{
				return Path.Combine(addInParentPath, highestVersionDir.Name, GetAddInVSTOFileName(appName));
			}
		}



		private static string GetAppManifestRegistryPath(AldeTixName appName, bool bit32, bool currentUser)
		{
			var addInVstoInManifestPath = string.Empty;
			switch (appName)
			{
				case AldeTixName.SSI_Tools_For_MSProject:
					if (bit32)
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.CyraVikForMSP_HKCU32_ManifestPath : SSIRegistryHelper.CyraVikForMSP_HKLM32_ManifestPath;
					}
					else
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.CyraVikForMSP_HKCU64_ManifestPath : SSIRegistryHelper.CyraVikForMSP_HKLM64_ManifestPath;
					}

					break;

				case AldeTixName.SSI_Tools_For_MSExcel:
					if (bit32)
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.CyraVikForMSE_HKCU32_ManifestPath : SSIRegistryHelper.CyraVikForMSE_HKLM32_ManifestPath;
					}
					else
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.CyraVikForMSE_HKCU64_ManifestPath : SSIRegistryHelper.CyraVikForMSE_HKLM64_ManifestPath;
					}
					break;

				case AldeTixName.SSI_Presentation_Pro:
					if (bit32)
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.MelreNiaPro_HKCU32_ManifestPath : SSIRegistryHelper.MelreNiaPro_HKLM32_ManifestPath;
					}
					else
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.MelreNiaPro_HKCU64_ManifestPath : SSIRegistryHelper.MelreNiaPro_HKLM64_ManifestPath;
					}
					break;

				// Any other value uses the MS Project keys.
				default:
					if (bit32)
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.CyraVikForMSP_HKCU32_ManifestPath : SSIRegistryHelper.CyraVikForMSP_HKLM32_ManifestPath;
					}
					else
					{
						addInVstoInManifestPath = currentUser ? SSIRegistryHelper.CyraVikForMSP_HKCU64_ManifestPath : SSIRegistryHelper.CyraVikForMSP_HKLM64_ManifestPath;
					}
					break;
			}

			return addInVstoInManifestPath;
		}

		public static string GetAddInDirectoryName(AldeTixName appName)
		{
			switch (appName)
			{
				case AldeTixName.SSI_Tools_For_MSProject:
					return SSIFileHelper.CyraVikBaseDirectoryName;

				case AldeTixName.SSI_Tools_For_MSExcel:
					return SSIFileHelper.JalviLioDirectoryName;

				case AldeTixName.SSI_Presentation_Pro:
					return SSIFileHelper.MelreNiaProDirectoryName;
			}

			return null;
		}

		private static string GetAddInVSTOFileName(AldeTixName appName)
		{
			switch (appName)
			{
				case AldeTixName.SSI_Tools_For_MSProject:
					return SSIFileHelper.ElvaZaVSTOFileName;

				case AldeTixName.SSI_Tools_For_MSExcel:
					// For Excel and Presentation Pro the name includes the add-in's own folder, so
					// the default path points one folder deeper than for MS Project.
					return Path.Combine(SSIFileHelper.JalviLioDirectoryName, SSIFileHelper.JalviLioVSTOFileName);

				case AldeTixName.SSI_Presentation_Pro:
					return Path.Combine(SSIFileHelper.MelreNiaProDirectoryName, SSIFileHelper.MelreNiaProVSTOFileName);
			}

			return null;
		}

		public static string GetSSIAddinBaseInstallDirectoryPath(AldeTixName ssiAppName)
		{
			// A rooted local path becomes a file URI, and LocalPath turns it back into an
			// operating-system path.
			Uri addInManifestUri = new Uri(GetAddInManifestPath(ssiAppName));

			var baseDirectoryName = SSIFileHelper.CyraVikBaseDirectoryName;
			var defaultPath = SSIFileHelper.CyraVikDefaultPath;
			// MS Project keeps the defaults: the folder name SSI_Tools and the default root
			// itself.
			switch (ssiAppName)
			{
				case AldeTixName.SSI_Tools_For_MSExcel:
					baseDirectoryName = SSIFileHelper.JalviLioDirectoryName;
					defaultPath = Path.Combine(defaultPath, SSIFileHelper.JalviLioDirectoryName);
					break;

				case AldeTixName.SSI_Presentation_Pro:
					baseDirectoryName = SSIFileHelper.MelreNiaProDirectoryName;
					defaultPath = Path.Combine(defaultPath, SSIFileHelper.MelreNiaProDirectoryName);
					break;
			}

			// GetFullPath normalizes the folder that is returned.
			return Path.GetFullPath(GetBaseDirectory(addInManifestUri.LocalPath, baseDirectoryName, defaultPath));
		}

		/// <summary>
		/// Takes in a file path to an add-in and a base directory to work back to if actual location is found.
		/// </summary>
		private static string GetBaseDirectory(string addInPath, string baseDirectoryFolder, string defaultPath)
		{
			string baseDir = string.Empty;

			var addInPathList = new List<string>();

			try
			{

				// Splits on both separator kinds; a null path throws here and the default is
				// returned.
				addInPathList = new List<string>(addInPath.Split(new char[] { Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar }));
			}
			catch (Exception)
			{
				return defaultPath;
			}
			

			if (addInPathList.Count == 0)
			{
				return defaultPath;
			}

			// Path.Combine("C:", "Apps") gives the drive-relative "C:Apps", so the drive is first
			// merged with a separator into the next segment. For example, ["C:","Apps",…] becomes
			// ["C:\Apps",…].
			if (addInPathList[0].EndsWith(":"))
			{
				addInPathList[1] = $@"{addInPathList[0]}{Path.DirectorySeparatorChar}{addInPathList[1]}";
				addInPathList.Remove(addInPathList[0]);
			}

			bool pathFound = false;
			int lineIndex = 0;

			// The match is exact and case-sensitive, and segments are joined up to and including
			// its first occurrence. For example, "C:\Apps\SSI_ExcelTools\Application
			// Files\v1\JalviLio.vsto" searched for "SSI_ExcelTools" gives
			// "C:\Apps\SSI_ExcelTools".
			if (addInPathList.Contains(baseDirectoryFolder))
			{
				while (pathFound == false)
				{
					if (addInPathList[lineIndex] == baseDirectoryFolder)
					{
						pathFound = true;
					}

					baseDir = Path.Combine(baseDir, addInPathList[lineIndex]);
					lineIndex++;
				}
				
			}
			else 
			{
				baseDir = defaultPath;
			}

			return baseDir;
		}

		/// <summary>
		/// Convenience function to accurately determine whether the full package is installed
		/// </summary>
		public static bool UserHasJalvelinPackage()
		{
			var hasJalvelinPackage = false;

			// && stops at the first false result; the Excel add-in is not required for this
			// package.
			if (SSIFileHelper.AreMelreNiaProFilesOnCurrentMachine() &&
				SSIFileHelper.AreElvaZaFilesOnCurrentMachine() &&
				SSIFileHelper.IsJalvelinPackageFileOnCurrentMachine())
			{
				hasJalvelinPackage = true;
			}

			return hasJalvelinPackage;
		}

		/// <summary>
		/// Convenience function to accurately determine whether the full SSI bundle is installed
		/// </summary>
		public static bool UserHasSSIBundle()
		{
			var hasSSIBundle = false;

			// Files from all three add-ins must be found; the package marker file is not checked
			// here.
			if (SSIFileHelper.AreMelreNiaProFilesOnCurrentMachine() &&
				SSIFileHelper.AreCyraVikForExcelFilesOnCurrentMachine() &&
				SSIFileHelper.AreElvaZaFilesOnCurrentMachine())
			{
				hasSSIBundle = true;
			}

			return hasSSIBundle;
		}

		#endregion Static Methods

		#endregion Methods
	}
	#endregion Methods
}
