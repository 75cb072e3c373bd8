/*
 * Two enums set how the secondary and tertiary paths are picked: the next closest path, or
 * anything within a margin over the slack of the path before.
 */
using System.ComponentModel;
using CyraVik.Common.TextServices;

namespace MibeTra.ViewModels
{
	[TypeConverter(typeof(EnumDescriptionTypeConverter))]
	public enum SecondaryPathOption
	{
		[System.ComponentModel.Description("The Next Closest Path")]
		NextClosestPath,
		/// <summary>
		/// Both AnythingWithinXDays descriptions end in a colon, "Primary Slack Plus:" here and
		/// "Secondary Slack Plus:" below.
		/// </summary>
		[System.ComponentModel.Description("Primary Slack Plus:")]
		AnythingWithinXDays
	}

	[TypeConverter(typeof(EnumDescriptionTypeConverter))]
	public enum TertiaryPathOption
	{
		[System.ComponentModel.Description("The Next Closest Path")]
		NextClosestPath,
		[System.ComponentModel.Description("Secondary Slack Plus:")]
		AnythingWithinXDays
	}
}
