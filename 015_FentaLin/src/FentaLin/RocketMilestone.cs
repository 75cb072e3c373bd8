using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Interop.PowerPoint;
using Microsoft.Office.Core;

namespace FentaLin
{
    /// <summary>
    /// Builds a rocket from five auto shapes that are aligned and then merged into one freeform.
    /// </summary>
    public class RocketMilestone
    {
        public RocketMilestone()
        {

        }

        /// <summary>
        /// Shapes are stacked from a 36pt-wide, 108pt-tall fuselage. The upper parts use 72% of
        /// that width (about 25.9pt).
        /// </summary>
        public static Shape CreateRocketShape(Presentation Pres, Int32 SlideID)
        {
            List<Shape> shapes = new List<Shape>();
            Single fuselageWidth = 36;

            shapes.Add(Pres.Slides.FindBySlideID(SlideID).Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 0, 0, fuselageWidth, 108));
            
            //The top trapezoid sits directly above the rectangle shape with the same left and width
            shapes.Add(Pres.Slides.FindBySlideID(SlideID).Shapes.AddShape(MsoAutoShapeType.msoShapeTrapezoid, 0, shapes[0].Top - 22, fuselageWidth, 22));
            // Slants the trapezoid so its narrow side matches the 72% body. For example, (36 -
            // 25.92) / (2 * 22) ≈ 0.229.
            shapes[1].Adjustments[1] = (float)((shapes[1].Width - (fuselageWidth * .72)) / (2f * shapes[1].Height));

            // The part is placed 53.9pt up while being 54pt tall, so it overlaps the piece below
            // by 0.1pt. Together with the triangle's 35.9/36 and the bottom trapezoid's Height -
            // 1, these overlaps let the union merge into one outline.
            shapes.Add(Pres.Slides.FindBySlideID(SlideID).Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, shapes[1].Left, (float)(shapes[1].Top - 53.9), (float)(fuselageWidth * .72), 54));

            shapes.Add(Pres.Slides.FindBySlideID(SlideID).Shapes.AddShape(MsoAutoShapeType.msoShapeIsoscelesTriangle, shapes[2].Left, (float)(shapes[2].Top - 35.9), shapes[2].Width, 36));

            shapes.Add(Pres.Slides.FindBySlideID(SlideID).Shapes.AddShape(MsoAutoShapeType.msoShapeTrapezoid, shapes[0].Left, (float)((shapes[0].Top + (shapes[0].Height - 1))), (float)(fuselageWidth * .72), 22));


            //Align and merge all shapes together to create a rocket

            //Align all the shapes by the centers so that they are easier to align when creating the rocket.
            Pres.Slides.FindBySlideID(SlideID).Shapes.Range(shapes.Select(shp=>shp.Name).ToArray()).Align(MsoAlignCmd.msoAlignCenters, MsoTriState.msoFalse);

            //Merge the shapes into a single design.
            Pres.Slides.FindBySlideID(SlideID).Shapes.Range(shapes.Select(shp => shp.Name).ToArray()).MergeShapes(MsoMergeCmd.msoMergeUnion);

            // MergeShapes creates a new freeform, so it is found again as the newest shape whose
            // name contains "Freeform".
            var rocket = (from shp in Pres.Slides.FindBySlideID(SlideID).Shapes.Cast<Shape>()
                         where shp.Name.Contains("Freeform")
                         orderby shp.Id descending
                         select shp).FirstOrDefault();
            rocket.LockAspectRatio = MsoTriState.msoTrue;

            return rocket;
        }
    }
}
