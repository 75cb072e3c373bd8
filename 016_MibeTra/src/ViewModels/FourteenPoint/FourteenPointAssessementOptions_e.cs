/*
 * Enum listing six option groups for the fourteen-point assessment, from the audit sets to the
 * baseline definition and Excel export fields.
 */
using MibeTra.Models;
using MibeTra.ViewModels.MultiProject;
using System.Windows.Forms;
using Newtonsoft.Json;
using MSProjectUtilities;

namespace MibeTra.ViewModels.FourteenPoint
{
	public enum FourteenPointAssessementOptions_e
	{
		FourteenPointAudits,
		AdditionalAudits,
		HighDurationDefinitions,
		TaskTypeDefinitions,
		ExcelExportFields,
		BaselineDefinition
	}
}
