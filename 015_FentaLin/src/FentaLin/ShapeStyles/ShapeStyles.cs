/*
 * Groups the fill, outline, effects and font styles of one shape, each replaceable as a whole with
 * change notification. It also keeps a PowerPoint shape as a legend, set through the constructor
 * or SetLegendShape. No constructor creates the sub-style objects, so they stay null until
 * assigned.
 */
using Microsoft.Office.Core;
using Microsoft.Office.Interop.PowerPoint;
using Prism.Mvvm;
using CyraVik.Common.Registry;

namespace FentaLin.ShapeStyles
{
    public class ShapeStyles : BindableBase
    {
        private ShapeFillStyle fill;
        public ShapeFillStyle Fill 
        { 
            get => fill; 
            set => SetProperty(ref fill, value); 
        }

        private ShapeOutlineStyle _outline;
        public ShapeOutlineStyle Outline
        {
            get => _outline;
            set => SetProperty(ref _outline, value);
        }

        private ShapeSpecialEffects _effects;
        public ShapeSpecialEffects Effects
        {
            get => _effects;
            set => SetProperty(ref _effects, value);
        }

        private ShapeFontStyle _font;
        public ShapeFontStyle Font 
        {
            get => _font; 
            set => SetProperty(ref _font, value); 
        }

        private Microsoft.Office.Interop.PowerPoint.Shape _legendShape;

        public ShapeStyles()
        {
            _legendShape = null;
        }

        /// <summary>
        /// A null argument leaves _legendShape at its default of null, which matches the
        /// parameterless constructor.
        /// </summary>
        public ShapeStyles(Microsoft.Office.Interop.PowerPoint.Shape legendShape)
        {
            if (legendShape != null)
            {
                _legendShape = legendShape;
            }
        }

        /// <summary>
        /// A null argument is ignored, so an existing legend shape can be replaced through this
        /// method but never cleared.
        /// </summary>
        public void SetLegendShape(Microsoft.Office.Interop.PowerPoint.Shape legendShape)
        {
            if (legendShape != null)
            {
                _legendShape = legendShape;
            }
        }
        private void SetPropertiesFromLegend()
        {

        }
    }
}
