/*
 * Builds a panel from a block reference by reading its size attributes, then mapping key points
 * from the block's local frame (X for width, Y for height) into drawing space with BlockTransform.
 * Direction vectors are then derived from those points. Width and Height must be read before the
 * points that use them, and EndPoint must be set before MidPoint and Normal.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Panel : Insert
    {
        #region Properties

        public Panel Section;
        public Vector3d Normal;
        public Vector3d NormalUp;
        public double Width { get; set; }
        public double Height { get; set; }
        public double Elevation { get; set; }
        private double W1 { get; set; }
        private double W2 { get; set; }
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
        public bool isReversed = false;

        #endregion Properties

        #region Constructor

        public Panel()
        {

        }

        public Panel(BlockReference br) : base(br)
        {
            this.StartPoint = this.Position;
            // The largest of the three width attributes wins, and missing ones count as 0; e.g.
            // Width 0, WN 600, W 0 gives a width of 600.
            this.Width = Maths.Max(new double[] {
                Blocks.DoubleProperty(br, "Width", 0),
                Blocks.DoubleProperty(br, "WN", 0),
                Blocks.DoubleProperty(br, "W", 0)
                });

            this.Height = Maths.Max(new double[] {
                Blocks.DoubleProperty(br, "Height", 0),
                Blocks.DoubleProperty(br, "H", 0)
                });

            this.W1 = Blocks.DoubleProperty(br, "W1", 0);
            this.W2 = Blocks.DoubleProperty(br, "W2", 0);

            // W1 and W2 are distances along the local X axis, mapped here to drawing-space points.
            this.W1p = new Point3d(0, 0, 0).Move(W1, 0, 0).TransformBy(BlockTransform);
            this.W2p = new Point3d(0, 0, 0).Move(W2, 0, 0).TransformBy(BlockTransform);

            // Pup50 still holds Origin from its initializer, so this gives a point 50 units along
            // local Y from the block origin; Pdown50 is 50 units the other way.
            this.Pup50 = Pup50.Move(0, 50, 0).TransformBy(BlockTransform);
            this.Pdown50 = Pdown50.Move(0, -50, 0).TransformBy(BlockTransform);

            // EndPoint lies Width along local X, so Normal below is the panel's unit width
            // direction in drawing space.
            this.EndPoint = Point3d.Origin.Move(Width, 0, 0).TransformBy(BlockTransform);
            this.MidPoint = EndPoint.MidPointTo(Position, 0.5);
            this.Normal = Position.GetVectorTo(EndPoint).GetNormal();

            // NormalUp is the unit direction of the panel's height in drawing space.
            this.EndPointUp = Point3d.Origin.Move(0, Height, 0).TransformBy(BlockTransform);
            this.NormalUp = Position.GetVectorTo(EndPointUp).GetNormal();
        }

        #endregion Constructor
    }
}
