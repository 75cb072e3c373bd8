/*
 * Abstract base for grid-based view models over Project data, adding task navigation on top of the
 * Excel-exporting base. GoToTask selects a task in Project and reports a failure in a message box.
 * CanGotoTask filters mouse events so that clicks on scroll bars or BRASATECComboBox controls do
 * not trigger navigation.
 */
using Exception = System.Exception;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

using MSProjectUtilities;

using Prism.Commands;

using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.WPF.Extended;

using MibeTra.Extensions;

using Microsoft.Office.Interop.MSProject;

namespace MibeTra.ViewModels
{
    public abstract class MSPDataGridViewModelBase : MSPExcelExportingViewModel
    {
        public MSPDataGridViewModelBase(IMSPHelper mspHelper, ISSIExcelHelper xlHelper) : base(mspHelper, xlHelper)
        {
        }

        protected void GoToTask(Task t)
        {
            try
            {
                // Any exception from the selection is shown as a message about leaving the entry
                // bar or cell editor, and it is not rethrown.
                t.Select(_mspHelper.MultiProject);
            }
            catch (Exception)
            {
                System.Windows.Forms.MessageBox.Show("You must click out of the entry bar or cell editor to perform this operation", "Error",
                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        protected bool CanGotoTask(MouseEventArgs parameter)
        {
            if(parameter == null) return false;
            FrameworkElement element = parameter.OriginalSource as FrameworkElement;
            // Walks up from the element that raised the event, so clicks on a scroll bar or inside
            // the combo box are excluded.
            if (element.FindParentOfType<ScrollBar>() != null) return false;
            if(element.FindParentOfType<BRASATECComboBox>() != null) return false;
            if (parameter == null) return false;
            return true;
        }
    }
}
