/*
 * Backs the directional path options panel. It fills the dropdown value lists, keeps the chosen
 * driving-slack log field in step with PathSettings, and enables or disables the ignore options
 * according to the dependency range. A DependencyRange change on the settings updates
 * EnableIgnoreOptions, and disabling it clears the near-path, constraint and leveling-delay flags.
 * The dependencies group's expanded state is read from and saved to the registry.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Events;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.DirectionalPath;
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using CyraVik.Common.Registry;

namespace MibeTra.ViewModels.DirectionalPath
{
    public partial class DirectionalPathOptionsViewModel : DependencyPathToolOptionsViewModelBase<DirectionalPathSettings>,
        IDisposable
    {
        public ObservableCollection<double> DrivingSlackToleranceValues
        {
            get => _drivingSlackToleranceValues;
            set => SetProperty(ref _drivingSlackToleranceValues, value);
        }

        public ObservableCollection<int> NearPathCalculationNumbers
        {
            get => _nearPathCalculationNumbers;
            set => SetProperty(ref _nearPathCalculationNumbers, value);
        }

        public ObservableCollection<int> NearPathDrivingSlackAdderValues
        {
            get => _nearPathDrivingSlackAdderValues;
            set => SetProperty(ref _nearPathDrivingSlackAdderValues, value);
        }

        public IMSPField SelectedDrivingSlackField
        {
            get => _selectedDrivingSlackField;
            set => SetProperty(ref _selectedDrivingSlackField, value);
        }

        public bool EnableIgnoreOptions
        {
            get => _enableIgnoreOptions;
            set => SetProperty(ref _enableIgnoreOptions, value);
        }

        public bool IsDependenciesGroupExpanded
        {
            get => _isDependenciesGroupExpanded;
            set => SetProperty(ref _isDependenciesGroupExpanded, value);
        }

        public DirectionalPathOptionsViewModel(IMSPHelper mspHelper,
            DirectionalPathSettings settings, IEventAggregator ea)
            : base(mspHelper, ea, settings)
        {
            _drivingSlackToleranceValues = new ObservableCollection<double>();
            _nearPathCalculationNumbers = new ObservableCollection<int>();
            _nearPathDrivingSlackAdderValues = new ObservableCollection<int>();

            // These run before this instance's PropertyChanged handler is attached below, so
            // initial values do not write back into PathSettings or clear its flags.
            SetEnableIgnoreOptions();
            LoadDrivingSlackToleranceCollections();
            LoadNearPathCalculationNumbers();
            LoadNearPathDrivingSlackAdderValues();

            // FirstOrDefault yields null when the stored field constant matches no field in the
            // list.
            SelectedDrivingSlackField = DrivingSlackFields.FirstOrDefault(f =>
                PathSettings.DrivingSlackLogField == f.FieldConstant);
            PathSettings.PropertyChanged += PathSettings_PropertyChanged;
            PropertyChanged += DirectionalPathOptionsViewModel_PropertyChanged;
        }

        protected override void LoadLogFieldCollections()
        {
            base.LoadLogFieldCollections();
            // A None entry at index 0 lets the user pick no driving-slack log field.
            DrivingSlackFields.Insert(0, MSPField.NoneField());
        }

        protected override void SetRegistrySettings()
        {
            base.SetRegistrySettings();
            // Creates the registry value with a default of expanded (true).
            RegistryHelper.CreateRegistryKey(PathSettings.RegistryPath, nameof(IsDependenciesGroupExpanded),
                true);
        }

        protected override void GetRegistrySettings()
        {
            base.GetRegistrySettings();
            IsDependenciesGroupExpanded = RegistryHelper.GetRegistryKeyValue(PathSettings.RegistryPath,
                nameof(IsDependenciesGroupExpanded), true);
        }

        protected override void PathSettings_AfterProjectSet(object sender, EventArgs e)
        {
            // The handler is detached while the new project's settings load, so restoring
            // SelectedDrivingSlackField does not write back into PathSettings or reach the base
            // handler.
            this.PropertyChanged -= DirectionalPathOptionsViewModel_PropertyChanged;
            base.PathSettings_AfterProjectSet(sender, e);
            SelectedDrivingSlackField = DrivingSlackFields.FirstOrDefault(f =>
                PathSettings.DrivingSlackLogField == f.FieldConstant);
            // Reregister thyself
            this.PropertyChanged += DirectionalPathOptionsViewModel_PropertyChanged;
        }

        private void PathSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(PathSettings.DependencyRange)) SetEnableIgnoreOptions();
        }

        private void SetEnableIgnoreOptions()
        {
            // AllDependencies disables the ignore options; every other range enables them.
            if (PathSettings.DependencyRange == PathDependencyRange.AllDependencies)
            {
                EnableIgnoreOptions = false;
                return;
            }

            EnableIgnoreOptions = true;
        }

        private void DirectionalPathOptionsViewModel_PropertyChanged(object sender,
            PropertyChangedEventArgs e)
        {
            // Copies the chosen field's constant into the settings.
            if (e.PropertyName == nameof(SelectedDrivingSlackField))
                PathSettings.DrivingSlackLogField = SelectedDrivingSlackField.FieldConstant;

            // Turning the ignore options off also resets the three settings they control, so no
            // hidden option stays active.
            if (e.PropertyName == nameof(EnableIgnoreOptions)
                && EnableIgnoreOptions == false)
            {
                PathSettings.CalculateNearPaths = false;
                PathSettings.IgnoreConstraints = false;
                PathSettings.IgnoreLevelingDelay = false;
            }

            if (e.PropertyName == nameof(IsDependenciesGroupExpanded))
                RegistryHelper.SaveRegistryKeyValue(PathSettings.RegistryPath, e.PropertyName,
                    IsDependenciesGroupExpanded);

            // Every change, whether handled above or not, is also passed to the base class
            // handler.
            DependencyPathOptionsViewModel_PropertyChanged(sender, e);
        }

        private void LoadNearPathCalculationNumbers()
        {
            // Fills the list with 1 through 9.
            for (var i = 1; i <= 9; i++)
                NearPathCalculationNumbers.Add(i);
        }

        private void LoadNearPathDrivingSlackAdderValues()
        {
            // Fills the list with 1 through 99.
            for (var i = 1; i <= 99; i++)
                NearPathDrivingSlackAdderValues.Add(i);
        }

        private void LoadDrivingSlackToleranceCollections()
        {
            // Produces 0, 0.1 through 0.9, 0.99, then 1 through 99; decimal stepping keeps each
            // tenth exact, so the inner loop stops at 0.9.
            for (var i = 0; i < 100; i++)
            {
                DrivingSlackToleranceValues.Add(i);
                if (i == 0)
                    for (var d = 0.1m; d < 1.0m; d += 0.1m)
                        DrivingSlackToleranceValues.Add((double) d);

                if (i == 0) DrivingSlackToleranceValues.Add(0.99);
            }
        }

        public override void Dispose()
        {
            // Detaches the settings handler so the settings object no longer calls into this
            // instance.
            if (PathSettings != null)
            {
                PathSettings.PropertyChanged -= PathSettings_PropertyChanged;
            }
            base.Dispose();
        }
    }
}
