/*
 * Two enums for schedule-risk results: whether results show as a graph, a table or a combo, and
 * whether an export covers all results or only the current one.
 */
using Prism.Commands;
using MibeTra.Models;
using MibeTra.ViewModels.FourteenPoint;
using MibeTra.ViewModels.MultiProject;
using System.Windows.Forms;
using Newtonsoft.Json;
using CyraVik.Common.Extensions;
using System.Windows;
using System.Windows.Forms.Integration;
using MSProjectUtilities;
using OfficeOpenXml;
using CyraVik.Common.FileServices;
using CyraVik.WPF.Extended;

namespace MibeTra.ViewModels.ScheduleRisk
{
	public enum ResultsViewType
	{
		Graph,
		Table,
		Combo
	}

	public enum ResultsExportOption
	{
		All,
		Current
	}
}
