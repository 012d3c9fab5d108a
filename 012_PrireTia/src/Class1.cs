/*
 * Declares a property bag for parameter records, a holder that pairs a curve with a center point,
 * a direction point and an angle, and a static routine that reads end point, width and block
 * properties from AutoCAD objects.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using jalviRen;
using jalviRen.Extensions;

namespace PrireTia
{
    public class ParameterItem
    {
        public ParameterItem() { }
        /// <summary>
        /// Every string property starts as null and Export starts as false, so readers must handle
        /// unset values.
        /// </summary>
        public string Id { get; set; } = null;
        public string UnitType { get; set; } = null;
        public string ParameterGroup { get; set; } = null;
        public string ParameterType { get; set; } = null;
        public string Name { get; set; } = null;
        public string GetFrom { get; set; } = null;
        public string Value { get; set; } = null;
        public bool Export { get; set; } = false;
    }
    class PointAndAngle
    {
        public Autodesk.AutoCAD.DatabaseServices.Curve Curve { get;set; }
        public Point3d Center = Point3d.Origin, Direction = Point3d.Origin;
        public double Angle = 0;
        /// <summary>
        /// Parameter order differs from field order: p becomes Center, p2 becomes Direction and a
        /// becomes Angle.
        /// </summary>
        public PointAndAngle(Point3d p, double a,Point3d p2,Autodesk.AutoCAD.DatabaseServices.Curve cv)
        {
            Curve = cv;
            Center = p;
            Direction = p2;
            Angle = a;
        }
    }

    class Class1
    {
        public static void Calculate()
        {
            DBObject ent = null;
            Curve cv = ent as Curve;
            Polyline pl = new Polyline();

            cv = ent as Curve;
            Point3d start01 = cv.StartPoint;
            Point3d end01 = cv.EndPoint;
            // The as cast gives null when the curve is not a polyline, which is why the next line
            // checks pl for null.
            pl = cv as Polyline;

            if (pl != null) pl.ConstantWidth.Equals(0);

            Line ln = new Line(new Point3d(0, 0, 0), new Point3d(15, 10, 0));
            BlockTableRecord bd = new BlockTableRecord();
            var origin = bd.Origin;
            var unit = bd.Units;
            var name = bd.Name;
            BlockReference block1 = new BlockReference(Point3d.Origin, bd.Id);
            var p010 = block1.Position;
            var scale = block1.ScaleFactors;
            // Maps the line's end point (15,10,0) by the reference's block transform, which
            // combines its position, scale factors and rotation.
            var endp = ln.EndPoint.TransformBy(block1.BlockTransform);
        }
    }
}
