/*
 * Describes a panel block insert. The BlockReference constructor reads the panel's size values,
 * then builds world points and unit direction vectors from them. Each derived point starts in the
 * block's own coordinates and is mapped through BlockTransform, so Normal follows the panel's
 * width direction and NormalUp its height direction. The parameterless constructor leaves every
 * field at its initial value.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Panel : Insert
    {
        public double Width { get; set; } = 0;
        public double Height { get; set; } = 0;
        public double Elevation { get; set; } = 0;
        public Panel Section = null;
        private double W1 { get; set; } = 0;
        private double W2 { get; set; } = 0;
        public bool PositionIsMidPoint = false;

        public Point3d MidPoint = Point3d.Origin;
        public Point3d EndPoint = Point3d.Origin;
        public Point3d EndPointUp = Point3d.Origin;
        public Point3d StartPoint = Point3d.Origin;
        public Point3d Pup50 = Point3d.Origin;
        public Point3d Pdown50 = Point3d.Origin;
        public string PanelName = "CVV";
        public Point3d W1p = Point3d.Origin;
        public Point3d W2p = Point3d.Origin;

        public Vector3d Normal = new Vector3d();
        public Vector3d NormalUp = new Vector3d();
        public bool isReversed = false;

        public Panel() { }
        
        public Panel(BlockReference br) : base(br) 
        {
            StartPoint = Position;
            // Width is Maths.Max over the Width, WN and W values, and Height below over Height and
            // H. Each value is read with a default of 0, so a block that carries only one of these
            // names still gets a size.
            Width = Maths.Max(new double[] { 
                Blocks.DoubleProperty(br, "Width", 0), 
                Blocks.DoubleProperty(br, "WN", 0), 
                Blocks.DoubleProperty(br, "W", 0) 
            });
            Height = Maths.Max(new double[] { 
                Blocks.DoubleProperty(br, "Height", 0), 
                Blocks.DoubleProperty(br, "H", 0) 
            });
            
            W1 = Blocks.DoubleProperty(br, "W1", 0);
            W2 = Blocks.DoubleProperty(br, "W2", 0);
            W1p = GeometryExtensions.Move(Point3d.Origin, W1, 0, 0).TransformBy(BlockTransform);
            W2p = GeometryExtensions.Move(Point3d.Origin, W2, 0, 0).TransformBy(BlockTransform);
            // Pup50 and Pdown50 start from their field initial value, Point3d.Origin, which is set
            // before this body runs. Move shifts them by 50 and -50 in Y before the transform.
            Pup50 = GeometryExtensions.Move(Pup50, 0, 50, 0).TransformBy(BlockTransform);
            Pdown50 = GeometryExtensions.Move(Pdown50, 0, -50, 0).TransformBy(BlockTransform);
            EndPoint = GeometryExtensions.Move(Point3d.Origin, Width, 0, 0).TransformBy(BlockTransform);
            MidPoint = Point3dExtensions.MidPointTo(EndPoint, Position, 0.5);
            // Normal is the unit direction from the insertion point to EndPoint. NormalUp below is
            // built the same way toward EndPointUp.
            Normal = Position.GetVectorTo(EndPoint).GetNormal();
            EndPointUp = GeometryExtensions.Move(Point3d.Origin, 0, Height, 0).TransformBy(BlockTransform);
            NormalUp = Position.GetVectorTo(EndPointUp).GetNormal();
        }
    }
}
