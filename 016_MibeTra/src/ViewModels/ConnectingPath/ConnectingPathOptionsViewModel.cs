/*
 * Edits ConnectingPathSettings from the options view by mapping two selected driving slack fields
 * to field constants. At construction, and after the settings' project is set, each selection is
 * found in DrivingSlackFields by its stored constant; it is null when nothing matches. When either
 * selection changes, its FieldConstant is written back into PathSettings. The property-changed
 * handler is detached while the project-set refresh reassigns the selections, so that refresh does
 * not write back into the settings.
 */
#region Namespaces

using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism;
using Prism.Commands;
using Prism.Events;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.ConnectingPath;
using System.ComponentModel;
using System.Linq;

#endregion
namespace MibeTra.ViewModels.ConnectingPath
{
    public partial class ConnectingPathOptionsViewModel : DependencyPathToolOptionsViewModelBase<ConnectingPathSettings>
    {
        #region Properties
        public IMSPField SelectedDrivingSlackFromStartTaskField
        {
            get { return _selectedDrivingSlackFromStartTaskField; }
            set
            {
                SetProperty(ref _selectedDrivingSlackFromStartTaskField, value);
            }
        }
        public IMSPField SelectedDrivingSlackToEndTaskField
        {
            get { return _selectedDrivingSlackToEndTaskField; }
            set
            {
                SetProperty(ref _selectedDrivingSlackToEndTaskField, value);
            }
        }
        #endregion

        #region Constructor
        public ConnectingPathOptionsViewModel(IMSPHelper mspHelper, ConnectingPathSettings settings, IEventAggregator ea) 
            : base (mspHelper, ea, settings)
        {
            // Runs before the handler is attached, so these first assignments do not write back
            // into the settings.
            SelectedDrivingSlackFromStartTaskField = DrivingSlackFields.FirstOrDefault(f => f.FieldConstant == PathSettings.DrivingSlackFromStartTaskField);
            SelectedDrivingSlackToEndTaskField = DrivingSlackFields.FirstOrDefault(f => f.FieldConstant == PathSettings.DrivingSlackToEndTaskField);

            PropertyChanged += DependencyPathOptionsViewModel_PropertyChanged;
        }
        #endregion

        protected override void PathSettings_AfterProjectSet(object sender, System.EventArgs e)
        {
            // Detached before the base refresh and the reselection, and attached again at the end.
            PropertyChanged -= DependencyPathOptionsViewModel_PropertyChanged;

            base.PathSettings_AfterProjectSet(sender, e);

            SelectedDrivingSlackFromStartTaskField = DrivingSlackFields.FirstOrDefault(f => PathSettings.DrivingSlackFromStartTaskField == f.FieldConstant);
            SelectedDrivingSlackToEndTaskField = DrivingSlackFields.FirstOrDefault(f => PathSettings.DrivingSlackToEndTaskField == f.FieldConstant);

            PropertyChanged += DependencyPathOptionsViewModel_PropertyChanged;
        }

        protected override void DependencyPathOptionsViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // The base handler runs first, then the two driving slack selections are handled here.
            base.DependencyPathOptionsViewModel_PropertyChanged(sender, e);

            // Each selection updates only its own setting, so changing the from-start field leaves
            // the to-end field alone.
            if (e.PropertyName == nameof(SelectedDrivingSlackFromStartTaskField))
            {
                PathSettings.DrivingSlackFromStartTaskField = SelectedDrivingSlackFromStartTaskField.FieldConstant;
            }
            if (e.PropertyName == nameof(SelectedDrivingSlackToEndTaskField))
            {
                PathSettings.DrivingSlackToEndTaskField = SelectedDrivingSlackToEndTaskField.FieldConstant;
            }
        }
    }
}
