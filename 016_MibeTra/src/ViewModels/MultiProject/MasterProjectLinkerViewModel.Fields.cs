/*
 * Holds the private state of MasterProjectLinkerViewModel. It keeps observable lists of date, flag
 * and text fields and one selected field for each role the linker uses, along with the
 * IMasterProjectLinker, two commands, an IAldeTix reference and two flags.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using CyraVik.Common;
using TalteRo.MultiProject;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class MasterProjectLinkerViewModel
    {
        private IAldeTix _brasatecApp;
        private ObservableCollection<IMSPField> _dateFields;
        private ObservableCollection<IMSPField> _flagFields;
        private bool _isLinking;
        private DelegateCommand _linkHandoffsCommand;
        /// <summary>
        /// The linker is held only through its IMasterProjectLinker interface.
        /// </summary>
        private IMasterProjectLinker _linker;
        private bool _promptSave;
        private DelegateCommand _saveProjectCommand;
        private IMSPField _selectedDateCopyField;
        private IMSPField _selectedGiverFlagField;
        private IMSPField _selectedHandOffCodeTextField;
        private IMSPField _selectedLinkLogField;
        private IMSPField _selectedReceiverFlagField;
        private ObservableCollection<IMSPField> _textFields;
    }
}
