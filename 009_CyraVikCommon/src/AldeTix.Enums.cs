/*
 * Defines the enums shared by the add-ins: the Office host, the install scope, the product, the
 * registry value names, and the licensing and update settings. Several members carry Description
 * attributes with display text. SSIUpdateFrequency is bound to EnumDescriptionTypeConverter so
 * that its descriptions can serve as its converted text. Where these values travel as text in the
 * shown code, the member name is used, as in the licensing URL's product_id and the maintenance
 * status check.
 */
using Newtonsoft.Json;
using CyraVik.Common.Files;
using CyraVik.Common.Licensing;
using CyraVik.Common.Logging;
using CyraVik.Common.Registry;
using CyraVik.Common.TextServices;
using CyraVik.Common.Updates;
using System;
using System.ComponentModel;

namespace CyraVik.Common
{
	public enum OfficeApplicationName
	{
		[Description("Microsoft Project")]
		MSProject,
		[Description("Excel")]
		MSExcel,
		[Description("PowerPoint")]
		PowerPoint		
	}

	public enum InstallationType
	{
		[Description("User")]
		User,
		[Description("Machine")]
		Machine
	}

	public enum AldeTixName
	{
		[Description("CyraVik for Microsoft Project")]
		SSI_Tools_For_MSProject,
		[Description("CyraVik for Microsoft Excel")]
		SSI_Tools_For_MSExcel,
		[Description("SSI Presentation Professional")]
		SSI_Presentation_Pro,
	}

	/// <summary>
	/// this enum is kept here for backwards compatibility only and should not be modified.
	/// </summary>
	public enum OldSSIRegistryValue
	{
		ssiFirstUseDate,
		ActivationKeyString
	}

	public enum AldeTixRegistryValue
	{
		BuildDate,
		FirstUseDate,
		Install,
		LicenseKey,
		TrialLicenseKey,
		Version,
		UserEmail
	}

	public enum SSILicensingAPIActionType
	{
		LicenseKeyActivation,
		LicenseKeyCheck
	}

	public enum SSIMaintenanceAndSupportAPIActionType
	{
		MaintananceAndSupportCheck
	}

	public enum SSIMaintenanceAndSupportStatus
	{
		/// <summary>
		/// The maintenance check compares the API's Status string with this member's name, so
		/// renaming it changes which status counts as enrolled.
		/// </summary>
		Activated,
		Deactivated
	}

	public enum SSIProductID
	{
		/// <summary>
		/// The licensing URL sends the member name, not this Description, so renaming a member
		/// changes the product_id value sent.
		/// </summary>
		[Description("CYRAVIKBUNDLE")]
		CYRAVIKBUNDLE,
		[Description("CYRAVIKFORMICROSOFTPROJECT")]
		CYRAVIKFORMICROSOFTPROJECT,
		[Description("MILEVO")]
		MILEVO,
		[Description("CYRAVIKFORMICROSOFTEXCEL")]
		CYRAVIKFORMICROSOFTEXCEL,
		[Description("SSIHARRISPACKAGE")]
		SSIHARRISPACKAGE
	}

	[TypeConverter(typeof(EnumDescriptionTypeConverter))]
	public enum SSIUpdateFrequency
	{
		[Description("Always (When CyraVik starts)")]
		Always,
		[Description("Weekly")]
		Weekly,
		[Description("Monthly")]
		Monthly,
		[Description("Only When I ask")]
		OnlyWhenIAsk
	}

	public enum SSIUpdateMethod
	{
		Online,
		Locally,
		Disabled
	}

	public enum SSIUpdateSetting
	{
		LastTimeChecked,
		LocalUpdatePath,
		UpdateFrequency,
		UpdateMethod
	}
	
}
