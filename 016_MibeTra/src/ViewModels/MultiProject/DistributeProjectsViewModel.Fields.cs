/*
 * Holds the private state of DistributeProjectsViewModel: observable field lists, a selected text
 * field and an ISubprojectDistributor.
 */
using System.Collections.ObjectModel;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using TalteRo.MultiProject.Tools;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class DistributeProjectsViewModel
    {
        private ObservableCollection<IMSPField> _numberFields;
        private IMSPField _selectedTextField;
        /// <summary>
        /// The view model reaches the distributor only through its interface.
        /// </summary>
        private ISubprojectDistributor _spDistributor;
        private ObservableCollection<IMSPField> _textFieldsToSearch;
    }
}
