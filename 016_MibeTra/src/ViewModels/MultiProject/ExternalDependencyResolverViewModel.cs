/*
 * Three enums for the multi-project view models: how external dependencies are deleted (checked
 * ones or all invalid ones), which synchronization method is used, and how a text match is tested.
 */
using CyraVik.Common.TextServices;
using EnumsNET;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using CyraVik.Common.Extensions;
using CyraVik.Common.Forms;
using CyraVik.WPF.Extended;
using MibeTra.Models;
using System.Collections.Concurrent;
using System.ComponentModel;
using System.Windows;
using System.Windows.Forms;

namespace MibeTra.ViewModels.MultiProject
{
	public enum ExternalDependencyDeletionMode
	{
		DeleteCheckedExternalDependencies,
		DeleteAllInvalidExternalDependencies
	}

	public enum SynchronizationMethod
	{
		Handoffs,
		Hammocks,
		OneToOne
	}

	/// <summary>
	/// Each member carries display text in its Description attribute; for example, StartsWith
	/// carries "Start With".
	/// </summary>
	[TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
	public enum StringComparatorValue
	{
		[Description("Contain")]
		Contains,
		[Description("Start With")]
		StartsWith,
		[Description("End With")]
		EndsWith
	}
}
