/*
 * Draws transient markup (arrowheads, leaders, distance labels, crosses, circles, helper lines)
 * into a WorldGeometry, sizing most of it from the VIEWSIZE value read through Sysvar.Double so
 * the markup scales with the current view. Shapes are built once around the origin and moved into
 * place by PushModelTransform, with each push matched by a PopModelTransform. Shared static state
 * drives the output: ColorIndex colours most items, Scale enlarges some sizes, rand colours
 * DrawLine's circles, and the Arrow21 template is reused by DrawStandardArrow for every arrowhead.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;

namespace lorlaVik.AutoCad {
    public static class WorldGeometryExtensions {
        /// <summary>
        /// Builds a fresh arrowhead outline with its tip at location. Local X is aligned with the
        /// direction p0→topoint and local Y with that direction turned a quarter turn, both scaled
        /// by scale, so the arrow is 2*scale long and 1*scale wide; with scale 3 it spans 6 by 3.
        /// </summary>
        public static Polyline CreateArrowFrom(this Point3d p0, Point3d topoint, Point3d location, double scale = 1.0) {
            Polyline polyline2 = Curves.FromVertexs(Point2d.Origin, new Point2d(-2.0, -0.5), new Point2d(-2.0, 0.5), Point2d.Origin);
            polyline2.TransformBy(Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, location, p0.GetVectorTo(topoint).GetNormal() * scale, p0.GetVectorTo(topoint).RotateBy(Math.PI / 2.0).GetNormal() * scale, Vector3d.ZAxis * scale));
            return polyline2;
        }

        /// <summary>
        /// Translates later drawing by p; the caller must call PopModelTransform afterwards.
        /// </summary>
        public static void PushModelTransform(this WorldGeometry geo, Point3d p) {
            geo.PushModelTransform(Matrix3d.Displacement(p.GetAsVector()));
        }

        public static void MarkupBar(this WorldGeometry geo, Point3d p, Point3d pt, double left, double _right = 0.0, short color = 3) {
            // When _right satisfies Eq(0.0, 0.1), left is passed for both width arguments of
            // Curves.Rec, so a single width argument is enough.
            double num = _right.Eq(0.0, 0.1) ? left : _right;
            // The polyline is only needed for the Draw call, so the using block disposes it
            // straight afterwards.
            using (Polyline polyline = Curves.Rec(p, pt, left, num, true)) {
                polyline.ColorIndex = (int)color;
                geo.Draw(polyline);
            }
        }

        public static void MarkupLinear(this WorldGeometry geo, Point3d p, Point3d pt) {
            // The arrowhead sits at pt and points along p→pt; the line is drawn on top of it.
            geo.DrawStandardArrow(p, pt);
            geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(p, pt));
        }

        public static void MarkupPoint(this WorldGeometry geo, MarkupType type, params Point3d[] pts) {
            // Marker size follows the view: with VIEWSIZE 400 and Scale 1, length is 10, so the
            // cross arms reach 10 from the centre and the circle radius is 5.
            double length = Sysvar.Double("VIEWSIZE") * 0.025 * Scale;
            switch (type) {
                case MarkupType.Cross: {
                    Autodesk.AutoCAD.DatabaseServices.Line line = new Autodesk.AutoCAD.DatabaseServices.Line(Point3d.Origin.Polar(Math.PI / 4.0, length), Point3d.Origin.Polar(Math.PI / 4.0, 0.0 - length));
                    Autodesk.AutoCAD.DatabaseServices.Line line2 = new Autodesk.AutoCAD.DatabaseServices.Line(Point3d.Origin.Polar(3.0 * Math.PI / 4.0, length), Point3d.Origin.Polar(3.0 * Math.PI / 4.0, 0.0 - length));
                    line.ColorIndex = ColorIndex;
                    line2.ColorIndex = ColorIndex;
                    Point3d[] array = pts;
                    // One pair of lines is reused for every point by shifting the model transform,
                    // so no per-point entities are created.
                    foreach (Point3d vector in array) {
                        geo.PushModelTransform(Matrix3d.Displacement(vector.GetAsVector()));
                        geo.Draw(line);
                        geo.Draw(line2);
                        geo.PopModelTransform();
                    }

                    break;
                }
                // Only Cross and Circle draw anything; any other MarkupType value leaves the
                // switch without drawing.
                case MarkupType.Circle: {
                    Circle circle = new Circle(Point3d.Origin, Vector3d.ZAxis, 0.5 * length);
                    circle.ColorIndex = ColorIndex;
                    Point3d[] array = pts;
                    foreach (Point3d vector2 in array) {
                        geo.PushModelTransform(Matrix3d.Displacement(vector2.GetAsVector()));
                        geo.Draw(circle);
                        geo.PopModelTransform();
                    }

                    break;
                }
            }
        }

        /// <summary>
        /// Places the template by a move/rotate/scale transform at pt, rotated by p.GetAngleTo(pt)
        /// and sized by GetStandardScale. Both shared templates take the current ColorIndex; a
        /// supplied pl replaces Arrow21 and keeps its own colour.
        /// </summary>
        private static void DrawStandardArrow(this WorldGeometry geo, Point3d p, Point3d pt, Polyline pl = null) {
            geo.PushModelTransform(pt.GetMoveRotateScale(p.GetAngleTo(pt), p.GetStandardScale(pt)));
            Arrow21.ColorIndex = ColorIndex;
            Arrow22.ColorIndex = ColorIndex;
            geo.Draw(pl ?? Arrow21);
            geo.PopModelTransform();
        }

        public static void MarkupLeader(this WorldGeometry geo, Point3d p0, string str, string line2 = "", string textstyle = "") {
            // The elbow point is p0 moved by (d, d, 0) with d = VIEWSIZE*0.03*Scale; VIEWSIZE 400
            // gives d = 12.
            geo.MarkupLeader(p0, p0.Move(Sysvar.Double("VIEWSIZE") * 0.015 * 2.0 * Scale, Sysvar.Double("VIEWSIZE") * 0.015 * 2.0 * Scale, 0.0), str, line2, textstyle);
        }

        /// <summary>
        /// Text height is VIEWSIZE*0.015*Scale. The first line sits 0.2 of its height above the
        /// elbow p1; the optional second line sits 1.2 heights below. The underline runs from p1
        /// for 1.2 times the first line's width, lengthened to 1.2 times the second line's width
        /// when that line is wider than the current underline. The arrow is drawn at p0, pointing
        /// from p1 towards p0.
        /// </summary>
        public static void MarkupLeader(this WorldGeometry geo, Point3d p0, Point3d p1, string str, string line2 = "", string textstyle = "") {
            double num = Sysvar.Double("VIEWSIZE") * 0.015;
            Point3d point3d = p1.Move(num * 2.0 * Scale, 0.0, 0.0);
            using (DBText dBText = new DBText()) {
                dBText.TextString = str;
                dBText.Height = num * Scale;
                // An empty textstyle keeps the DBText's default style.
                if (textstyle != "") {
                    dBText.SetTextStyle(textstyle);
                }

                dBText.ColorIndex = ColorIndex;
                point3d = p1.Move(1.2 * dBText.Width(), 0.0, 0.0);
                dBText.Position = p1.Move(0.1 * dBText.Width(), 0.2 * dBText.Height, 0.0);
                geo.Draw(dBText);
            }

            if (line2 != "") {
                using (DBText dBText2 = new DBText()) {
                    dBText2.TextString = line2;
                    dBText2.Height = num * Scale;
                    if (textstyle != "") {
                        dBText2.SetTextStyle(textstyle);
                    }

                    dBText2.ColorIndex = ColorIndex;
                    // Example: first width 50 gives an underline of 60; a second width of 70
                    // exceeds 60, so the underline becomes 84.
                    if (point3d.X - p1.X < dBText2.Width()) {
                        point3d = p1.Move(1.2 * dBText2.Width(), 0.0, 0.0);
                    }

                    dBText2.Position = p1.Move(0.1 * dBText2.Width(), (0.0 - 1.2) * dBText2.Height, 0.0);
                    geo.Draw(dBText2);
                }
            }

            geo.DrawStandardArrow(p1, p0);
            geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(p1, p0));
            geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(p1, point3d));
        }

        /// <summary>
        /// The body matches MarkupLeader(p0, p1, ...) statement for statement, so both produce the
        /// same drawing.
        /// </summary>
        public static void MarkupLeaderSimpler(this WorldGeometry geo, Point3d p0, Point3d p1, string str, string line2 = "", string textstyle = "") {
            double num = Sysvar.Double("VIEWSIZE") * 0.015;
            Point3d point3d = p1.Move(num * 2.0 * Scale, 0.0, 0.0);
            using (DBText dBText = new DBText()) {
                dBText.TextString = str;
                dBText.Height = num * Scale;
                if (textstyle != "") {
                    dBText.SetTextStyle(textstyle);
                }

                dBText.ColorIndex = ColorIndex;
                point3d = p1.Move(1.2 * dBText.Width(), 0.0, 0.0);
                dBText.Position = p1.Move(0.1 * dBText.Width(), 0.2 * dBText.Height, 0.0);
                geo.Draw(dBText);
            }

            if (line2 != "") {
                using (DBText dBText2 = new DBText()) {
                    dBText2.TextString = line2;
                    dBText2.Height = num * Scale;
                    if (textstyle != "") {
                        dBText2.SetTextStyle(textstyle);
                    }

                    dBText2.ColorIndex = ColorIndex;
                    if (point3d.X - p1.X < dBText2.Width()) {
                        point3d = p1.Move(1.2 * dBText2.Width(), 0.0, 0.0);
                    }

                    dBText2.Position = p1.Move(0.1 * dBText2.Width(), (0.0 - 1.2) * dBText2.Height, 0.0);
                    geo.Draw(dBText2);
                }
            }

            geo.DrawStandardArrow(p1, p0);
            geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(p1, p0));
            geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(p1, point3d));
        }

        public static void DimDistance(this WorldGeometry geo, Point3d p, Point3d pt) {
            // Points closer than 0.001 draw nothing, which avoids a label and arrows on a
            // zero-length span.
            if (p.DistanceTo(pt) < 0.001) {
                return;
            }

            using (DBText dBText = new DBText()) {
                // The label is the 3D distance formatted by ToString(1), placed at the midpoint,
                // with height VIEWSIZE*0.01*Scale.
                dBText.TextString = p.DistanceTo(pt).ToString(1);
                dBText.Height = Sysvar.Double("VIEWSIZE") * 0.01 * Scale;
                dBText.ColorIndex = ColorIndex;
                dBText.Position = p.MidPointTo(pt);
                geo.Draw(dBText);
            }

            // Arrowheads at both ends, each pointing outwards along the segment.
            geo.DrawStandardArrow(p, pt);
            geo.DrawStandardArrow(pt, p);
            geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(p, pt));
        }

        /// <summary>
        /// Arrowhead scale is the smaller of VIEWSIZE*0.02 and 15% of the segment length. Example:
        /// VIEWSIZE 400 gives 8, so a 20-unit segment gets 3 (a 6-unit Arrow21) and a 100-unit one
        /// gets 8. A zero distance falls back to 8. Scale is not applied here.
        /// </summary>
        public static double GetStandardScale(this Point3d p, Point3d pt) {
            double a = p.DistanceTo(pt);
            double b = Sysvar.Double("VIEWSIZE") * 0.02;
            return (a > 0.0) ? Math.Min(b, 0.15 * a) : b;
        }

        /// <summary>
        /// Differs from DimDistance(p, pt): text height ignores Scale, colour is fixed at 9, and
        /// only one arrowhead is drawn, at pt.
        /// </summary>
        public static void DimRadius(this WorldGeometry geo, Point3d p, Point3d pt) {
            if (p.DistanceTo(pt) < 0.001) {
                return;
            }

            using (DBText dBText = new DBText()) {
                dBText.TextString = p.DistanceTo(pt).ToString(1);
                dBText.Height = Sysvar.Double("VIEWSIZE") * 0.01;
                dBText.ColorIndex = 9;
                dBText.Position = p.MidPointTo(pt);
                geo.Draw(dBText);
            }

            geo.DrawStandardArrow(p, pt);
            geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(p, pt));
        }

        /// <summary>
        /// Dimensions each consecutive pair; points A, B, C give A–B and B–C. Fewer than two points
        /// draws nothing.
        /// </summary>
        public static void DimDistance(this WorldGeometry geo, params Point3d[] pts) {
            if (pts.Length > 1) {
                for (int i = 0; i < pts.Length - 1; i++) {
                    Point3d point3d = pts[i];
                    Point3d point3d2 = pts[i + 1];
                    // Pairs are skipped when Dist2d is at most 1E-05, yet the label shows the full
                    // DistanceTo value.
                    if (point3d.Dist2d(point3d2) > 1E-05) {
                        using (DBText dBText = new DBText()) {
                            dBText.TextString = point3d.DistanceTo(point3d2).ToString(1);
                            dBText.Height = Sysvar.Double("VIEWSIZE") * 0.01;
                            dBText.ColorIndex = 9;
                            dBText.Position = point3d.MidPointTo(point3d2);
                            geo.Draw(dBText);
                        }

                        geo.DrawStandardArrow(point3d, point3d2);
                        geo.DrawStandardArrow(point3d2, point3d);
                        geo.Draw(new Autodesk.AutoCAD.DatabaseServices.Line(point3d, point3d2));
                    }
                }
            }
        }

        public static void MarkupDistance(this WorldGeometry geo, Point3d pnear, Point3d p5) {
            // Draws the label only, with no arrows or line, and this DBText is not disposed inside
            // a using block.
            DBText dBText = new DBText();
            dBText.TextString = pnear.DistanceTo(p5).ToString(1);
            dBText.Height = Sysvar.Double("VIEWSIZE") * 0.01;
            dBText.ColorIndex = 9;
            dBText.Position = pnear.MidPointTo(p5);
            geo.Draw(dBText);
        }

        public static void Draw(this WorldGeometry geo, DBObjectCollection dbs) {
            // Only items that are Entity objects are drawn; other DBObjects are skipped.
            foreach (DBObject db in dbs) {
                if (db is Autodesk.AutoCAD.DatabaseServices.Entity d) {
                    geo.Draw(d);
                }
            }
        }

        /// <summary>
        /// Accepts any element type; elements that are not Entity objects are ignored.
        /// </summary>
        public static void Draw<T>(this WorldGeometry geo, IEnumerable<T> dbs) {
            foreach (T db in dbs) {
                if (db is Autodesk.AutoCAD.DatabaseServices.Entity d) {
                    geo.Draw(d);
                }
            }
        }

        public static void DrawPLine(this WorldGeometry geo, params Point3d[] pts) {
            Polyline polyline = Curves.FromVertexs(pts);
            polyline.ColorIndex = 9;
            geo.Draw(polyline);
        }

        /// <summary>
        /// The line gets colour 8. c1 is moved to the start point with radius min(VIEWSIZE*0.02,
        /// 0.15*length), or VIEWSIZE*0.02 for a near-zero line. c3 keeps the caller's centre and
        /// gets half those sizes. Each circle gets a random colour from 1 to 10.
        /// </summary>
        public static void DrawLine(this WorldGeometry geo, Point3d start, Point3d end, Circle c1 = null, Circle c3 = null) {
            double num = Sysvar.Double("VIEWSIZE");
            Autodesk.AutoCAD.DatabaseServices.Line line = new Autodesk.AutoCAD.DatabaseServices.Line(start, end);
            line.ColorIndex = 8;
            geo.Draw(line);
            if (c1 != null) {
                c1.Center = line.StartPoint;
                c1.Radius = ((line.Length < 1E-07) ? (num * 0.02) : Math.Min(num * 0.02, 0.15 * line.Length));
                c1.ColorIndex = rand.Next(1, 11);
                geo.Draw(c1);
            }

            if (c3 != null) {
                c3.Radius = ((line.Length < 1E-07) ? (num * 0.01) : Maths.Min(num * 0.01, 0.075 * line.Length));
                c3.ColorIndex = rand.Next(1, 11);
                geo.Draw(c3);
            }

            // The arrowhead is drawn only for lines of length 0.001 or more.
            if (!(line.Length < 0.001)) {
                geo.DrawStandardArrow(start, end);
            }
        }

        /// <summary>
        /// Arrowhead template in the XY plane: tip at the origin, base at x = -2, width 1. It is
        /// shared by every DrawStandardArrow call.
        /// </summary>
        private static Polyline Arrow21 = Curves.FromVertexs(Point2d.Origin, new Point2d(-2.0, -0.5), new Point2d(-2.0, 0.5), Point2d.Origin);

        /// <summary>
        /// Same shape as Arrow21 but twice as wide; DrawStandardArrow colours it without drawing
        /// it.
        /// </summary>
        private static Polyline Arrow22 = Curves.FromVertexs(Point2d.Origin, new Point2d(-2.0, -1.0), new Point2d(-2.0, 1.0), Point2d.Origin);

        /// <summary>
        /// Default colour for most markup; changing it affects every later call.
        /// </summary>
        public static int ColorIndex = 251;

        /// <summary>
        /// Multiplies marker, leader and DimDistance(p, pt) text sizes; arrowhead sizing does not
        /// use it.
        /// </summary>
        public static double Scale = 1.0;

        /// <summary>
        /// Supplies DrawLine's random circle colours.
        /// </summary>
        public static Random rand = new Random();

        public enum MarkupType {
            Cross = 0,
            Circle = 1,
        }
    }
}
