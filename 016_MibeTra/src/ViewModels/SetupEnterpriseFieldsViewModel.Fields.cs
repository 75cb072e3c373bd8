/*
 * Holds the private state of SetupEnterpriseFieldsViewModel: a dialog service, a logger and an
 * Excel helper.
 */
using Prism.Services.Dialogs;
using CyraVik.Common.Logging;
using CyraVik.Common.EPPlusExcelUtilities;

namespace MibeTra.ViewModels
{
    public partial class SetupEnterpriseFieldsViewModel
    {
        private IDialogService _dialogService;
        private ISSILogger _logger;
        private ISSIExcelHelper _xlHelper;
    }
}
