/*
 * Holds a shape's fill color as an int RGB value and a fill type; each setter uses Prism's
 * SetProperty, which raises PropertyChanged only on a real change.
 */
using Prism.Mvvm;
using System;

namespace FentaLin.ShapeStyles
{
    public class ShapeFillStyle : BindableBase
    {
        private int _fillColorRGB;
        public int FillColorRGB { get => _fillColorRGB; 
            set => SetProperty(ref _fillColorRGB, value); 
        }
        private ShapeFillType type;
        public ShapeFillType Type { get => type; 
            set => SetProperty(ref type, value); 
        }
    }
}
