/*
 * Bindable font settings for a shape's text: color as an int RGB value, size, alignment, and bold,
 * italic and underline flags. Each setter calls Prism's SetProperty, which stores the value and
 * raises PropertyChanged only when it differs from the current one, so bound views refresh only on
 * actual changes. No range checks are made on size or color.
 */
using Microsoft.Office.Core;
using Prism.Mvvm;

namespace FentaLin.ShapeStyles
{
    public class ShapeFontStyle : BindableBase
    {
        private int _colorRGB;
        public int ColorRGB 
        { 
            get => _colorRGB; 
            set => SetProperty(ref _colorRGB, value); 
        }
        private double _size;
        public double Size 
        {
            get => _size;
            set => SetProperty(ref _size, value); 
        }
        private ShapeTextAlignment _textAlignment;
        public ShapeTextAlignment TextAlignment 
        { 
            get => _textAlignment; 
            set => SetProperty(ref _textAlignment, value); 
        }
        /// <summary>
        /// The style flags are plain bools rather than Office tri-state values, so they cannot
        /// express a mixed state.
        /// </summary>
        private bool _bold;
        public bool Bold 
        { 
            get => _bold; 
            set => SetProperty(ref _bold, value); 
        }
        private bool _italic;
        public bool Italic 
        { 
            get => _italic; 
            set => SetProperty(ref _italic, value); 
        }
        private bool _underline;
        public bool Underline 
        { 
            get => _underline; 
            set => SetProperty(ref _underline, value); 
        }
    }
}
