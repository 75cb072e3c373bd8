/*
 * Base class for multi-project tools that holds the shared handoff settings, with change
 * notification through Prism's SetProperty.
 */
namespace TalteRo.MultiProject
{ 
	public abstract class MultiProjectToolBase : Prism.Mvvm.BindableBase, IMultiProjectToolBase
    {

        private IMultiProjectHandoffSettings _baseOptions;
        public IMultiProjectHandoffSettings BaseOptions
        {
            get => _baseOptions;
            // SetProperty raises PropertyChanged only when the new value differs, so assigning the
            // same settings object again does nothing.
            set => SetProperty(ref _baseOptions, value);
        }

        public MultiProjectToolBase(IMultiProjectHandoffSettings baseSettings){
            BaseOptions = baseSettings;
        }
    }
}
