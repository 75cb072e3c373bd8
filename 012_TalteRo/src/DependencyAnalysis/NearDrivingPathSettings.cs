/*
 * Holds three bindable options for near-driving-path analysis, each raising PropertyChanged
 * through SetProperty when its value changes.
 */
using Prism.Mvvm;

namespace TalteRo.DependencyAnalysis
{
    public class NearDrivingPathSettings : BindableBase
    {
        NearDrivingPathOption _pathOption;
        bool _getPath;
        double _additionalSlackToleranceValue;

        public NearDrivingPathOption PathOption
        {
            get { return _pathOption; }
            set { SetProperty(ref _pathOption, value); }
        }

        public bool GetPath
        {
            get { return _getPath; }
            set { SetProperty(ref _getPath, value); }
        }

        public double AdditionalSlackToleranceValue
        {
            get { return _additionalSlackToleranceValue; }
            set { SetProperty(ref _additionalSlackToleranceValue, value); }
        }

        /// <summary>
        /// Neither constructor sets anything, so the properties start at the enum's zero value,
        /// false and 0.0.
        /// </summary>
        public NearDrivingPathSettings()
        {

        }

        public NearDrivingPathSettings(string regPath)
        {

        }
    }
}
