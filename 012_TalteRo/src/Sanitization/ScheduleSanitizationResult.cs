/*
 * Carries the outcome of a schedule sanitization run: a SanitizationResult value, a message, and
 * the ChangedTaskModel rows for the Excel report.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using MSProjectUtilities.Tasks;
using Newtonsoft.Json;
using OfficeOpenXml;
using OfficeOpenXml.Table;
using Prism.Ioc;
using CyraVik.Common;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms;
using CyraVik.WaitIndicator;
using System.Collections.Generic;
using ProjWait = CyraVik.WaitIndicator.WaitIndicator;

namespace TalteRo.Sanitization
{
    public class ScheduleSanitizationResult
    {
        public SanitizationResult Result { get; set; }

        public string Message { get; set; }

        /// <summary>
        /// Has no initializer, so ChangedTasks stays null until a caller assigns a list.
        /// </summary>
        public List<ChangedTaskModel> ChangedTasks { get; set; }
    }
}
