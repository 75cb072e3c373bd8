/*
 * Picks the unique ID text to show for a task in a multi-value binding whose first value is the
 * task and whose second is an integrated-project helper. When the helper lists any subprojects,
 * the ID comes from its GetTaskUID; otherwise, or with no helper, the task's own UniqueID is used.
 * A missing task gives an empty string.
 */
using MSProject = Microsoft.Office.Interop.MSProject;
using MSPu = MSProjectUtilities;
using MSPuIntegProj = MSProjectUtilities.MultiProject;
using MSPuIntegrationHelper = MSProjectUtilities.MultiProject.IMSPIntegratedProjectHelper;
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Data;

namespace MibeTra.Converters
{
    public class MSPUIDConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The as casts turn values of the wrong type into null: a non-task first value gives
            // an empty string, and a non-helper second value falls back to UniqueID. The array
            // needs at least two elements.
            MSProject.Task task = values[0] as MSProject.Task;
            MSPuIntegrationHelper iHelper = values[1] as MSPuIntegrationHelper;
            if (task != null)
            {
                if (iHelper != null)
                {
                    if (iHelper.MSPSubProjects.Any())
                    {
                        return iHelper.GetTaskUID(task).ToString();
                    }
                    else
                    { return task.UniqueID.ToString(); }
                }
                else
                {
                    return task.UniqueID.ToString();
                }
            }
            else
            {
                return string.Empty;
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            // Returns null, so nothing is written back to the binding sources.
            return null;
        }
    }
}
