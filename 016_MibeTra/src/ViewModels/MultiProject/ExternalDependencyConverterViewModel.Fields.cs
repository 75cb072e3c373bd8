/*
 * Holds the private state of ExternalDependencyConverterViewModel: three commands, the
 * ExternalDependencyConverter, a logger and handoff settings. It also keeps observable lists of
 * fields, delimiters and subproject entries, the current selections in them, a digit count, a
 * preview string and a running flag.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using CyraVik.Common.Logging;
using TalteRo.MultiProject;
using TalteRo.MultiProject.Models;
using TalteRo.MultiProject.Tools;
using System.Collections.ObjectModel;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class ExternalDependencyConverterViewModel
    {
        private DelegateCommand _browseToSpreadsheetCommand;
        private ExternalDependencyConverter _converter;
        /// <summary>
        /// Delimiters are single characters, and _selectedDelimiter holds a char of the same type.
        /// </summary>
        private ObservableCollection<char> _delimiters;
        private DelegateCommand _exportSubprojectAbbreviationsCommand;
        private ObservableCollection<IMSPField> _handoffCodeFields;
        private ObservableCollection<IMSPField> _handoffFlagFields;
        /// <summary>
        /// The digit count is stored as an int.
        /// </summary>
        private int _handoffNumberDigits;
        private string _handoffPreview;
        private bool _isRunning;
        private ISSILogger _logger;
        private IMultiProjectHandoffSettings _multiProjectBaseOptions;
        private DelegateCommand _runCommand;
        private char _selectedDelimiter;
        private IMSPField _selectedGiverFlagField;
        private IMSPField _selectedHandoffCodeField;
        private IMSPField _selectedReceiverFlagField;
        /// <summary>
        /// The field name is used as it stands, spelling included.
        /// </summary>
        private LinkedSubprojectConversionInfo _selectedSubprojectAbbreviaton;
        private ObservableCollection<LinkedSubprojectConversionInfo> _subprojectAbbreviations;
    }
}
