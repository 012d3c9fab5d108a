/*
 * Extension methods that edit AutoCAD dimension entities in memory: they mirror a dimension, set
 * arrow blocks and text colour, split a dimension at points, stretch dimensions that share a
 * point, resize a rotated dimension along an axis and position its text. Several methods rebuild
 * the dimension line the same way, from XLine1Point, a corrected second point and an offset by
 * DimLinePoint. PlaceNear and PlaceFar pick an end and then hand off to Place. The methods only
 * change properties, so the caller must have the entity open for write inside its own transaction.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class DimExtentions
    {
        /// <summary>
        /// Transforms only the two extension-line points and the dimension-line point; Rotation and
        /// any custom text position are left unchanged.
        /// </summary>
        public static void Mirror(this RotatedDimension ald, Matrix3d m3d)
        {
            ald.XLine1Point = ald.XLine1Point.TransformBy(m3d);
            ald.XLine2Point = ald.XLine2Point.TransformBy(m3d);
            ald.DimLinePoint = ald.DimLinePoint.TransformBy(m3d);
        }
        public static void SetDimblock(this Dimension ald, ObjectId _ClosedBlank1, ObjectId _ClosedBlank2)
        {
            // Dimsah must be on for the separate first and second arrow blocks to be used.
            ald.Dimsah = true;
            ald.Dimblk1 = _ClosedBlank1;
            ald.Dimblk2 = _ClosedBlank2;
        }
        /// <summary>
        /// Returns clones covering the consecutive intervals between the given points and the two
        /// extension points, ordered by 2D distance from XLine1Point. Example: extension points
        /// (0,0) and (10,0), split point (4,0) gives the order 0, 4, 10 and two clones measuring 4
        /// and 6. The original dimension is left unchanged, and the clones are new objects that the
        /// caller must add to a database.
        /// </summary>
        public static DBObjectCollection SplitDimension(this RotatedDimension rd, double tol = 0.001, params Point3d[] _pts)
        {
            DBObjectCollection ro = new DBObjectCollection();
            var pts = new List<Point3d>();
            pts.Add(_pts);
            // Endpoints are added only when no supplied point lies within tol of them, so a split
            // point on an end does not create a duplicate.
            if (!pts.Contains(rd.XLine1Point, tol)) pts.Add(rd.XLine1Point);
            if (!pts.Contains(rd.XLine2Point, tol)) pts.Add(rd.XLine2Point);
            pts = pts.OrderBy(x => x.Dist2d(rd.XLine1Point)).ToList();
            for (int i = 0; i < pts.Count - 1; i++)
            {
                var _clone = rd.Clone() as RotatedDimension;
                _clone.XLine1Point = pts[i];
                _clone.XLine2Point = pts[i + 1];
                // A clone whose measurement is no more than tol is dropped, which is what happens
                // when two sorted points coincide.
                if (_clone.Measurement > tol)
                    ro.Add(_clone);
            }

            return ro;

        }
        /// <summary>
        /// Moves every dimension with an extension point within 0.1 (2D) of ptold onto ptnew; if
        /// both of its points match, only XLine1Point moves.
        /// </summary>
        public static void ConnectedStretch(this List<RotatedDimension> dms, Point3d ptold, Point3d ptnew)
        {
            foreach (var d in dms.Where(x => x.XLine1Point.Dist2d(ptold).Eq(0, 0.1) || x.XLine2Point.Dist2d(ptold).Eq(0, 0.1)))
            {
                if (d.XLine1Point.Dist2d(ptold).Eq(0, 0.1)) d.XLine1Point = ptnew;
                else d.XLine2Point = ptnew;
            }
        }
        public static void SetDimColorIndex(this Dimension rd, short clindex = 1)
        {
            // Dimclrt is the colour of the dimension text; the default index 1 is ACI red.
            rd.Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, clindex);
        }
        public static Line DimLine(this RotatedDimension dm)
        {
            Point3d pt1 = dm.XLine1Point;
            // XLine2Point is passed to Near together with two candidates lying Measurement away
            // from XLine1Point along Rotation, one in each direction, so the base line runs in the
            // dimension's measuring direction.
            Point3d pt2 = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement));
            var baseL = new Line(pt1, pt2);
            // The base line is then moved using DimLinePoint; the resulting ends are the values
            // DimLinePointList, DimLinePoint1 and DimLinePoint2 return.
            baseL.Move(dm.DimLinePoint);
            return baseL;
        }
        public static List<Point3d> DimLinePointList(this RotatedDimension dm)
        {
            var dline = DimLine(dm);
            return new List<Point3d>() { dline.StartPoint, dline.EndPoint };
        }
        public static Point3d DimLinePoint1(this RotatedDimension dm)
        {
            Point3d pt1 = dm.XLine1Point;
            Point3d pt2 = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement));
            var baseL = new Line(pt1, pt2);
            baseL.Move(dm.DimLinePoint);
            return baseL.StartPoint;
        }
        public static Point3d DimLinePoint2(this RotatedDimension dm)
        {
            Point3d pt1 = dm.XLine1Point;
            Point3d pt2 = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement));
            var baseL = new Line(pt1, pt2);
            baseL.Move(dm.DimLinePoint);
            return baseL.EndPoint;
        }
        public static Point3d DimLinePoint1(this AlignedDimension dm)
        {
            // Aligned dimensions measure along the line between their extension points, so no
            // correction of the second point is needed here.
            Point3d pt1 = dm.XLine1Point;
            Point3d pt2 = dm.XLine2Point;
            var baseL = new Line(pt1, pt2);
            baseL.Move(dm.DimLinePoint);
            return baseL.StartPoint;
        }
        public static Point3d DimLinePoint2(this AlignedDimension dm)
        {
            Point3d pt1 = dm.XLine1Point;
            Point3d pt2 = dm.XLine2Point;
            var baseL = new Line(pt1, pt2);
            baseL.Move(dm.DimLinePoint);
            return baseL.EndPoint;
        }
        public enum DimDirectional { Top, Bottom, Left, Right }
        /// <summary>
        /// Changes the measured length by moving one extension point by measure minus Measurement,
        /// straight along Y for Top/Bottom or along X for Left/Right, whatever the Rotation.
        /// Example: Top with points at Y=0 and Y=10, Measurement 10 and measure 15 moves the Y=10
        /// point up by 5. If the coordinates are equal, XLine2Point moves.
        /// </summary>
        public static void SetMeasurement(this RotatedDimension dm, double measure, DimDirectional dd)
        {
            Point3d pt1 = dm.XLine1Point;
            Point3d pt2 = dm.XLine2Point;
            if (dd == DimDirectional.Top)
            {
                if (pt1.Y > pt2.Y) dm.XLine1Point = dm.XLine1Point.Move(0, measure - dm.Measurement, 0);
                else dm.XLine2Point = dm.XLine2Point.Move(0, measure - dm.Measurement, 0);
            }
            else if (dd == DimDirectional.Bottom)
            {
                if (pt1.Y < pt2.Y) dm.XLine1Point = dm.XLine1Point.Move(0, -(measure - dm.Measurement), 0);
                else dm.XLine2Point = dm.XLine2Point.Move(0, -(measure - dm.Measurement), 0);
            }
            else if (dd == DimDirectional.Left)
            {
                if (pt1.X < pt2.X) dm.XLine1Point = dm.XLine1Point.Move(-(measure - dm.Measurement), 0, 0);
                else dm.XLine2Point = dm.XLine2Point.Move(-(measure - dm.Measurement), 0, 0);
            }
            else if (dd == DimDirectional.Right)
            {
                if (pt1.X > pt2.X) dm.XLine1Point = dm.XLine1Point.Move(measure - dm.Measurement, 0, 0);
                else dm.XLine2Point = dm.XLine2Point.Move(measure - dm.Measurement, 0, 0);
            }
        }
        /// <summary>
        /// Sends the text to whichever dimension-line end Near selects for pt, comparing within
        /// 0.1; PlaceFar does the same with Far.
        /// </summary>
        public static void PlaceNear(this RotatedDimension dm, Point3d pt)
        {
            Point3d pt1 = dm.DimLinePoint1();
            Point3d pt2 = dm.DimLinePoint2();
            var near = pt.Near(pt1, pt2);
            dm.Place(near.Dist2d(pt1).Eq(0, 0.1) ? DimLocation.Start : DimLocation.End);
        }
        public static void PlaceFar(this RotatedDimension dm, Point3d pt)
        {
            Point3d pt1 = dm.DimLinePoint1();
            Point3d pt2 = dm.DimLinePoint2();
            var far = pt.Far(pt1, pt2);
            dm.Place(far.Dist2d(pt1).Eq(0, 0.1) ? DimLocation.Start : DimLocation.End);
        }
        public enum DimLocation
        {
            Middle,
            Start,
            End,
            Leader
        }
        /// <summary>
        /// The object pt means a Point3d for Middle, Start, End and Leader, or a double offset
        /// length for Start and End. Dimtmove 0 makes the dimension line follow the text, 1 adds a
        /// leader and 2 moves the text freely without one.
        /// </summary>
        public static void Place(this RotatedDimension dm, DimLocation loc, object pt = null)
        {
            try
            {
                Point3d pt1 = dm.XLine1Point;
                Point3d pt2 = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement));
                var baseL = new Line(pt1, pt2);
                baseL.Move(dm.DimLinePoint);

                Point3d basePt = baseL.StartPoint;
                if (loc == DimLocation.Middle)
                {
                    dm.Dimtmove = 0;
                    if (pt != null) dm.TextPosition = (Point3d)pt;
                    else
                    {
                        dm.Dimtmove = 2;
                        dm.Dimatfit = 2;
                    }

                    return;
                }
                else if (loc == DimLocation.Start || loc == DimLocation.End)
                {
                    // Measured between the extension points, not the moved line; it scales the
                    // default offset to min(1, 0.1 × length), for example 0.5 for a length of 5,
                    // or 1 when the length is 0.001 or less.
                    double distOnLine = pt1.DistanceTo(pt2);
                    dm.Dimtmove = 0;
                    if (pt != null && pt is Point3d)
                    {
                        basePt = (Point3d)pt;
                        var normal = (basePt.Near(pt1, pt2).GetVectorTo(basePt.Far(pt1, pt2)).GetNormal()) * (distOnLine > 0.001 ? Math.Min(1, 0.1 * distOnLine) : 1);
                        dm.TextPosition = basePt + normal;
                    }
                    else
                    {
                        // Without a point the text sits past the chosen end, pushed along the
                        // vector from the farther toward the nearer extension point.
                        basePt = loc == DimLocation.End ? baseL.EndPoint : baseL.StartPoint;
                        Vector3d normal;
                        if (pt is double)
                        {
                            normal = (basePt.Far(pt1, pt2).GetVectorTo(basePt.Near(pt1, pt2)).GetNormal()) * (double)pt;
                        }
                        else normal = (basePt.Far(pt1, pt2).GetVectorTo(basePt.Near(pt1, pt2)).GetNormal()) * (distOnLine > 0.001 ? Math.Min(1, 0.1 * distOnLine) : 1);
                        dm.TextPosition = basePt + normal;
                    }


                }
                else if (loc == DimLocation.Leader && pt != null)
                {
                    dm.Dimtmove = 1;
                    // The point is used as a vector added to the midpoint of the dimension line.
                    dm.TextPosition = baseL.MidPoint() + ((Point3d)pt).GetAsVector();
                }
            }
            catch
            {

            }

        }
        public static void Reset(this RotatedDimension dm) => dm.UsingDefaultTextPosition = true;
        /// <summary>
        /// Only Start and End do anything: x is the distance beyond that end along the line and |y|
        /// the perpendicular distance. A positive y picks the perpendicular candidate nearer the
        /// midpoint of the extension points, and zero or a negative y picks the farther one.
        /// Dimtmove 1 draws a leader to the text.
        /// </summary>
        public static void Place(this RotatedDimension dm, DimLocation loc, double x, double y)
        {
            try
            {
                Point3d pt1 = dm.XLine1Point;
                Point3d pt2 = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement));
                var baseL = new Line(pt1, pt2);
                baseL.Move(dm.DimLinePoint);
                pt1 = baseL.StartPoint;
                pt2 = baseL.EndPoint;
                double distOnLine = pt1.DistanceTo(pt2);
                if (loc == DimLocation.Start || loc == DimLocation.End)
                {

                    dm.Dimtmove = 1;
                    Point3d basePt = loc == DimLocation.End ? baseL.EndPoint : baseL.StartPoint;
                    Vector3d normal = loc == DimLocation.End ? pt1.GetVectorTo(pt2).GetNormal() : pt2.GetVectorTo(pt1).GetNormal();
                    var pp1 = (basePt + normal * x) + normal.RotateBy(Math.PI / 2, Vector3d.ZAxis) * y.Abs();
                    var pp2 = (basePt + normal * x) + normal.RotateBy(3 * (Math.PI / 2), Vector3d.ZAxis) * y.Abs();
                    dm.TextPosition = y > 0 ? dm.XLine1Point.MidPointTo(dm.XLine2Point).Near(pp1, pp2) : dm.XLine1Point.MidPointTo(dm.XLine2Point).Far(pp1, pp2);

                    return;
                }
            }
            catch
            {

            }

        }

    }
}
