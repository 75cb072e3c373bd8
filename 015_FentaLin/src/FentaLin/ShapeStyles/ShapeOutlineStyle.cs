/*
 * Bindable outline settings for a shape: color as an int RGB value, line weight, and the Office
 * line style and pattern, each notifying through SetProperty when changed.
 */
using Microsoft.Office.Core;
using Prism.Mvvm;

namespace FentaLin.ShapeStyles
{
    public class ShapeOutlineStyle : BindableBase
    {
        private int _colorRGB;
        public int ColorRGB 
        { get => _colorRGB; 
            set => SetProperty(ref _colorRGB, value); 
        }
        private float _weight;
        public float Weight 
        { 
            get => _weight; 
            set => SetProperty(ref _weight, value); 
        }
        /// <summary>
        /// default(MsoLineStyle) is 0, which names no member of that enum, so a new instance holds
        /// no named style until one is assigned.
        /// </summary>
        private MsoLineStyle _style;
        public MsoLineStyle Style 
        { 
            get => _style; 
            set => SetProperty(ref _style, value); 
        }
        private MsoPatternType _pattern;
        public MsoPatternType Pattern 
        { 
            get => _pattern; 
            set => SetProperty(ref _pattern, value); 
        }
    }
}
