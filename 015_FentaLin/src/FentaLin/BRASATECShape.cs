/*
 * Abstract base that pairs a PowerPoint shape with an ID and a design style, plus a shape-type
 * value that only subclasses can set, because the field is protected and its property has no
 * setter.
 */
namespace FentaLin
{
    public abstract class BRASATECShape : ISSIShape
    {
        protected BRASATECShapeType _brasatecShapeType;
        public BRASATECShapeType BRASATECShapeType { get { return _brasatecShapeType; } }
        private Microsoft.Office.Interop.PowerPoint.Shape _shape;
        public Microsoft.Office.Interop.PowerPoint.Shape Shape { get { return _shape; } set { _shape = value; } }
        public int ID { get; set; }
        public ShapeDesign ShapeStyle { get; set; }

        protected BRASATECShape()
        {

        }
    } 
}
