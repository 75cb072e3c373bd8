/*
 * Holds one flag, show, for the browse page view model.
 */
namespace MibeTra.ViewModels
{
    public partial class ChangeImporterBrowsePageViewModel
    {
        private bool show;
    }
}
