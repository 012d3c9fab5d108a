/*
 * Previews a copy of a set of objects that follows the cursor and turns as it moves. Sampler
 * stores each new picked point in dragPoint. WorldDraw then rebuilds the matrix from basePoint and
 * dragPoint, draws the objects through it and keeps it for the Transform property.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik.AutoCad
{
    public class CopyAndRotateJig : DrawJig
    {
        public Point3d basePoint;
        public Point3d dragPoint;

        private Matrix3d xform;
        private DBObjectCollection dbs1;
        private JigPromptPointOptions options;
        public CopyAndRotateJig(DBObjectCollection _dbs1, Point3d basePoint, JigPromptPointOptions options)
        {
            this.basePoint = basePoint;
            dbs1 = _dbs1;
            this.options = options;
        }
        public Matrix3d Transform { get { return this.xform; } }
        protected override bool WorldDraw(WorldDraw draw)
        {
            WorldGeometry geo = draw.Geometry;

            double dAngle = basePoint.GetAngleTo(dragPoint);
            // The displacement is applied first, moving basePoint onto dragPoint. The rotation
            // then turns the moved objects about dragPoint in the XY plane.
            xform = Matrix3d.Rotation(dAngle, Vector3d.ZAxis, dragPoint)
                     .PostMultiplyBy(Matrix3d.Displacement(basePoint.GetVectorTo(dragPoint)));
            geo.PushModelTransform(xform);
            geo.Draw(dbs1);
            geo.PopModelTransform();

            return true;
        }
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            PromptPointResult result = prompts.AcquirePoint(options);

            // Reporting NoChange for a repeated point tells the jig not to redraw while the cursor
            // stands still.
            if (result.Value.IsEqualTo(this.dragPoint))
                return SamplerStatus.NoChange;
            this.dragPoint = result.Value;
            return SamplerStatus.OK;
        }
    }
}
