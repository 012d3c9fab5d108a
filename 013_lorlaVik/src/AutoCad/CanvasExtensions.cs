/*
 * Renders AutoCAD geometry onto a WPF Canvas as Line, Ellipse and Path shapes. Draw clears the
 * canvas, reads the objects for a set of ids inside a transaction and passes them to the
 * collection overload of DrawInLine. That overload scales and centres the set to fit the canvas,
 * explodes it into pieces and sends each line, circle or arc to a primitive drawer. Each primitive
 * flips y against the canvas ActualHeight, because drawing y grows upward while canvas y grows
 * downward. The brush helpers turn color indexes, entity colors and layer colors into
 * SolidColorBrush, and ColorName gives a display name for an index.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.IO;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Media;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// Draw in Canvas
    /// </summary>
    public static class CanvasExtensions
    {

        #region ConvertToBrush
        /// <summary>
        /// Convert BYLAYER colorindex to Brush
        /// </summary>
        public static System.Windows.Media.SolidColorBrush ConvertToBrush(this int p) => new System.Windows.Media.SolidColorBrush(Paints.FromIndex(p, p));
        /// <summary>
        /// Convert BYLAYER colorindex to Brush
        /// </summary>
        public static System.Windows.Media.SolidColorBrush ConvertToBrush(this short p) => new System.Windows.Media.SolidColorBrush(Paints.FromIndex((int)p, (int)p));
        #endregion


        #region DrawInLine
        /// <summary>
        /// Draw Line in Canvas
        /// </summary>
        public static void DrawInLine(this System.Windows.Controls.Canvas cv, Autodesk.AutoCAD.DatabaseServices.Line ln, System.Windows.Media.SolidColorBrush br, double thickness)
        {
            // Only X and Y of the endpoints are used, so any Z value is dropped.
            cv.DrawInLine(ln.StartPoint.X, ln.StartPoint.Y, ln.EndPoint.X, ln.EndPoint.Y, br, thickness);
            
            }
        /// <summary>
        /// Draw Line in Canvas
        /// </summary>
        public static void DrawInLine(this System.Windows.Controls.Canvas cv, double x1, double y1, double x2, double y2, System.Windows.Media.SolidColorBrush br, double thickness)
        {
            // The flip needs the rendered height, so a canvas that is not yet laid out (height 0)
            // gives flipped y values of 0 minus y. Example: height 200 and y1 50 give Y1 150.
            double dy = cv.ActualHeight;
            var l = new System.Windows.Shapes.Line();
            l.Stroke = br;
            l.X1 = x1;
            l.Y1 = dy-y1;
            l.X2 = x2;
            l.Y2 = dy-y2;
            l.StrokeThickness = thickness;
            // Snapping and aliased edges keep thin strokes crisp instead of blurred across two
            // pixels.
            l.SnapsToDevicePixels = true;
            l.SetValue(System.Windows.Media.RenderOptions.EdgeModeProperty, System.Windows.Media.EdgeMode.Aliased);
            // Shapes are only appended, so callers clear the canvas first, as Draw does, or old
            // shapes stay.
            cv.Children.Add(l);
        }
        /// <summary>
        /// Draw Ellipse in Canvas
        /// </summary>
        public static void DrawEllipse(this System.Windows.Controls.Canvas cv, Autodesk.AutoCAD.DatabaseServices.DBObject d, System.Windows.Media.SolidColorBrush br, double thickness)
        {
            // Only a Circle is drawn; any other object is ignored. Its diameter is passed as both
            // height and width.
            var c = d as Autodesk.AutoCAD.DatabaseServices.Circle;
            if (c != null) cv.DrawEllipse(c.Center.X, c.Center.Y, 2 * c.Radius, 2 * c.Radius, br, thickness);
        }
        /// <summary>
        /// Draw Ellipse in Canvas
        /// </summary>
        public static void DrawEllipse(this System.Windows.Controls.Canvas cv, double x1, double y1,  double h0, double w0, System.Windows.Media.SolidColorBrush br, double thickness)
        {
             double dy = cv.ActualHeight;
            var l = new System.Windows.Shapes.Ellipse();
            l.Stroke = br;
            l.Height = h0;
            l.Width = w0;

            // Canvas.SetLeft and SetTop place the top-left corner, so half the size is taken off
            // the centre. Example: centre (100,50), diameter 20 and canvas height 200 give Left 90
            // and Top 200-50-10=140.
            System.Windows.Controls.Canvas.SetLeft(l, x1 - 0.5 * w0);
            System.Windows.Controls.Canvas.SetTop(l, dy - y1 - 0.5 * h0);
            l.StrokeThickness = thickness;
            l.SnapsToDevicePixels = true;
            l.SetValue(System.Windows.Media.RenderOptions.EdgeModeProperty, System.Windows.Media.EdgeMode.Aliased);
            cv.Children.Add(l);
        }
        /// <summary>
        /// Draw Arc in Canvas
        /// </summary>
        public static void DrawArc(this System.Windows.Controls.Canvas cv, Autodesk.AutoCAD.DatabaseServices.Arc a, System.Windows.Media.SolidColorBrush br, double thickness)
        {
            double dy = cv.ActualHeight;

            System.Windows.Media.PathFigure pathFigure = new System.Windows.Media.PathFigure();
            pathFigure.StartPoint = new System.Windows.Point(a.StartPoint.X, dy - a.StartPoint.Y);

            System.Windows.Media.ArcSegment arcSegment = new System.Windows.Media.ArcSegment();
            arcSegment.Point = new System.Windows.Point(a.EndPoint.X, dy - a.EndPoint.Y);
            arcSegment.Size = new System.Windows.Size(a.Radius, a.Radius);
            // The large-arc flag is set when the arc is longer than half the circumference.
            // Example: radius 10 and length 40 is more than 31.4, so WPF takes the long way round
            // between the two endpoints.
            arcSegment.IsLargeArc = a.Length > Math.PI * a.Radius;
            // Clockwise sweep is used as the direction from StartPoint to EndPoint, because the
            // y flip turns the drawing's counterclockwise arc into a clockwise one.
            arcSegment.SweepDirection = System.Windows.Media.SweepDirection.Clockwise;
            // Both Size radii are equal, so the segment traces a circle whatever this rotation is.
            arcSegment.RotationAngle = a.StartAngle - a.EndAngle;


            // WPF needs the chain Path, PathGeometry, PathFigure, ArcSegment; the figure holds the
            // start point and the segment holds the end point.
            System.Windows.Media.PathSegmentCollection segmentCollection = new System.Windows.Media.PathSegmentCollection();
            segmentCollection.Add(arcSegment);
            pathFigure.Segments = segmentCollection;
            System.Windows.Media.PathFigureCollection pathFigureCollection = new System.Windows.Media.PathFigureCollection();
            pathFigureCollection.Add(pathFigure);
            System.Windows.Media.PathGeometry pathGeometry = new System.Windows.Media.PathGeometry();
            pathGeometry.Figures = pathFigureCollection;
            System.Windows.Shapes.Path path = new System.Windows.Shapes.Path();
            path.Stroke = br;
            path.StrokeThickness = thickness;
            path.SnapsToDevicePixels = true;
            path.SetValue(System.Windows.Media.RenderOptions.EdgeModeProperty, System.Windows.Media.EdgeMode.Aliased);
            path.Data = pathGeometry;
            cv.Children.Add(path);
        }
        /// <summary>
        /// Multiple switches depending on the type of Object 
        /// </summary>
        public static void DrawInLine(this System.Windows.Controls.Canvas cv, double x, double y, Autodesk.AutoCAD.DatabaseServices.BlockReference br, double thickness,double scale=1)
        {

            var dbs = new DBObjectCollection();
            // The passed reference itself is moved so its insertion point lands on (x,y). The
            // caller's object keeps this position and the scale below.
            br.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(br.Position.GetVectorTo(new Autodesk.AutoCAD.Geometry.Point3d(x, y, 0d))));
            // Scaling about the new position keeps the insertion point at (x,y).
            br.TransformBy(Matrix3d.Scaling(scale, br.Position));
            br.Explode(dbs);
            // Scale 1 and fit false mean the pieces are drawn at their own coordinates, with no
            // fitting transform.
            DrawInLine(cv, dbs, thickness, 1, false);
        }
        /// <summary>
        /// Multiple switches depending on the type of Object of entities collection
        /// </summary>
        public static void DrawInLine(this System.Windows.Controls.Canvas cv, Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs0,double thickness,double scale0=0, bool fit=true)
        {
            // The extents of the whole set anchor both transforms at ext.MinPoint.
            var ext = dbs0.GetExtents();
            double Wid0 = cv.ActualWidth;
            double Hei0 = cv.ActualHeight;

            double Wid,Hei,scale;
            Wid = ext.MaxPoint.X - ext.MinPoint.X;
            Hei = ext.MaxPoint.Y - ext.MinPoint.Y;



            // Returns without drawing when the canvas has no size yet or the set is flat, for
            // example a single horizontal line. This avoids dividing by zero below.
            if (Hei0 == 0 || Wid0 == 0 || Hei == 0 || Wid ==0) return;
            scale = scale0;
            // The non-short-circuit | evaluates both sides; a scale is computed when none was
            // given or when fitting is asked for.
            if(scale == 0 | fit)
            {
                // The larger ratio makes the set fit both ways. Example: extents 400x100 on a
                // 200x200 canvas give ratios 2 and 0.5, so scale is 2 and the set becomes 200x50.
                scale = Math.Max(Hei / Hei0, Wid / Wid0);
                if (scale <= 0) scale = 1;
            }


            // Scaling by 1/scale about MinPoint keeps that corner in place, so the displacement
            // below still lines up.
            var mt = Matrix3d.Scaling(1 / scale, ext.MinPoint);
            var mt2 = Matrix3d.Identity;

            // Moves MinPoint to the origin and centres the set along the axis with spare room. In
            // the 400x100 example width limits, so y is offset by 0.5*(200-50)=75. For 100x400 the
            // x offset would be 75.
            mt2 = Matrix3d.Displacement(ext.MinPoint.GetVectorTo(Wid / Wid0 < Hei / Hei0 ?
                new Point3d(0.5 * (Wid0 - (Wid / scale)), 0, 0) : new Point3d(0, 0.5 * (Hei0 - (Hei / scale)), 0)));

            var dbs = dbs0.Explode();

            foreach (var r in dbs)
            {
                var e0 = r as Entity;
                if (e0 == null) continue;

                // Scaling must come before the displacement, because mt2 was worked out from the
                // unscaled MinPoint.
                if (scale != 1) e0.TransformBy(mt);
                if (fit) e0.TransformBy(mt2);

                // Each entity is exploded again so that blocks and polylines reach the drawers as
                // simple curves.
                foreach (var er in e0.Explode())
                {
                    var e = er as Entity;
                    if (e == null) continue;

                    // Each piece gets its own brush, so parts on different layers or with
                    // different colors keep them.
                    var b = e.SolidBrush();
                    // Lines, circles and arcs are drawn; any other type, such as text, is skipped.
                    var ln = er as Autodesk.AutoCAD.DatabaseServices.Line;
                    if (ln != null) cv.DrawInLine(ln, b, thickness);
                    else
                    {
                        var c = er as Autodesk.AutoCAD.DatabaseServices.Circle;
                        if (c != null) cv.DrawEllipse(c, b, thickness);
                        else
                        {
                            var a = er as Autodesk.AutoCAD.DatabaseServices.Arc;
                            if (a != null) cv.DrawArc(a, b, thickness);
                        }
                    }

                }
            }
        }
        #endregion


        #region Functions
        /// <summary>
        /// Return a SolidColorBrush from an AutoCAD Object
        /// </summary>
        public static System.Windows.Media.SolidColorBrush SolidBrush(this Entity e)
        {
            // The layer's index is looked up alongside the entity's own ColorIndex, and both go to
            // Paints.FromIndex.
            int i = Tbls.LayerColorIndex(e);
            System.Windows.Media.SolidColorBrush br =
               new System.Windows.Media.SolidColorBrush(Paints.FromIndex(e.ColorIndex, i));
            return br;
        }

        /// <summary>
        /// Return a SolidColorBrush from an AutoCAD Layer
        /// </summary>
        public static System.Windows.Media.SolidColorBrush SolidBrush(string layer)
        {
            // The layer's index is passed as both arguments.
            int i = Tbls.LayerColorIndex(layer);
                System.Windows.Media.SolidColorBrush br =
             new System.Windows.Media.SolidColorBrush(Paints.FromIndex(i, i));
            return br;
        }

        /// <summary>
        /// Return a SolidColorBrush from an AutoCAD color index
        /// </summary>
        public static System.Windows.Media.SolidColorBrush SolidBrush(this int layerindex)
        {
            System.Windows.Media.SolidColorBrush br =
             new System.Windows.Media.SolidColorBrush(Paints.FromIndex(layerindex, layerindex));
            return br;
        }
        /// <summary>
        /// Get stringValue from an AutoCAD color index
        /// </summary>
        public static string ColorName(int i)
        {
            string str = i.ToString();
            // 256 and 0 are the special ByLayer and ByBlock indexes, and 1 to 7 are the standard
            // named colors. Others read like "Color 30".
            switch (i)
            {
                case 256: str = "ByLayer"; break;
                case 0: str = "ByBlock"; break;
                case 1: str = "Red"; break;
                case 2: str = "Yellow"; break;
                case 3: str = "Green"; break;
                case 4: str = "Cyan"; break;
                case 5: str = "Blue"; break;
                case 6: str = "Magenta"; break;
                case 7: str = "White"; break;
                default: str = "Color " + i.ToString(); break;
            }
            return str;
        }
        /// <summary>
        /// Clear canvas and draw in line
        /// </summary>
        public static void Draw(this System.Windows.Controls.Canvas cv,Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ids)
        {
            // An empty id set returns before clearing, so the previous drawing stays shown.
            if (ids.Count == 0) return;
            // Clearing first keeps repeated calls from stacking shapes.
            cv.Children.Clear();

            Database db = HostApplicationServices.WorkingDatabase;
            // The objects are opened and drawn while this transaction is active.
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {

                var dbo = SS.ToDBS(ids, OpenMode.ForRead);
                // Thickness 1 with the default scale0 of 0 and fit true, so the selection is
                // fitted and centred in the canvas.
                cv.DrawInLine(dbo, 1);
                tr.Commit();

            }
        }

        #endregion
    }
}
