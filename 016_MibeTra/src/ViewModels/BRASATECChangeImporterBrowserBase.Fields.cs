/*
 * Holds the browse command and whether importing changes can proceed.
 */
using Prism.Commands;

namespace MibeTra.ViewModels
{
    public partial class BRASATECChangeImporterBrowserBase
    {
        protected DelegateCommand _browseForTrackedChangesCommand;
        protected bool _canProceedImportingChanges;
    }
}
