/*
 * Keeps a set of AutoCAD entities with a base point and the scale factor currently applied to
 * them.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.Debug
{
    public class EntsTransform
    {
        public List<Entity> Entities = new List<Entity>();
        public Point3d Position = Point3d.Origin;
        public Point3d Centroid = Point3d.Origin;
        public Point3d Direction = Point3d.Origin;
        public double Scaled = 1;
        public MarkupHow MarkupHow = MarkupHow.Unknown;
        public EntsTransform()
        {
        }
        public void Scale(double newscale)
        {
            if (newscale < 0.0000000001) return;
            foreach (Entity ent in Entities)
            {
                // Scales by the ratio to the factor already in effect, so going from Scaled 2 to
                // newscale 3 applies 1.5 about Position; factors below 1e-10 are ignored.
                ent.TransformBy(Matrix3d.Scaling(newscale / Scaled, Position));
            }
            Scaled = newscale;
        }

    }
}
