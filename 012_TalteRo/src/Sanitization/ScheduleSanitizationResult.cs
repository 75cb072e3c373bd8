using EPPlusExcelUtilities;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using MSProjectUtilities.Tasks;
using Newtonsoft.Json;
using OfficeOpenXml;
using OfficeOpenXml.Table;
using Prism.Ioc;
using TalteRo.Logging;
using CyraVik.Common;
using CyraVik.Common.FileServices;
using CyraVik.WaitIndicator;
using TalteRo.Extensions;
using TalteRo.Utilities;
using System.Collections.Generic;
using ProjWait = CyraVik.WaitIndicator.WaitIndicator;
using CyraVik.Common.Forms;
using TalteRo.Views;
using TalteRo._06___Menu_Items._05___Options;

namespace TalteRo.Sanitization
{
    /// <summary>
    /// Outcome of one sanitization run, returned to the caller so it can show the message and
    /// report the changed tasks.
    /// </summary>
    public class ScheduleSanitizationResult
    {
        public SanitizationResult Result { get; set; }

        public string Message { get; set; }

        /// <summary>
        /// Each entry becomes one row of the spreadsheet report of tasks whose dates, duration or
        /// completion differ.
        /// </summary>
        public List<ChangedTaskModel> ChangedTasks { get; set; }
    }
}
