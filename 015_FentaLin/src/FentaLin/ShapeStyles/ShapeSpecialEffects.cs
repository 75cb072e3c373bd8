/*
 * Two bindable flags for whether a shape gets a 3D bevel and a shadow, each raising
 * PropertyChanged only on change.
 */
using Prism.Mvvm;

namespace FentaLin.ShapeStyles
{
    public class ShapeSpecialEffects : BindableBase
    {
        private bool _has3DBevel;
        public bool Has3DBevel 
        { 
            get => _has3DBevel; 
            set => SetProperty(ref _has3DBevel, value); 
        }
        private bool _hasShadow;
        public bool HasShadow 
        { 
            get => _hasShadow; 
            set => SetProperty(ref _hasShadow, value); 
        }
    }
}
