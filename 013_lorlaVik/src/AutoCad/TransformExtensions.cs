/*
 * Applies Matrix3d transforms to points, extents and entities, always in the order the matrices
 * are given. Points are returned as new values, extents are changed through a ref parameter, and
 * entities are transformed in place, one matrix at a time. The Move, Rotate, Mirroring and Scale
 * helpers each build one displacement, Z-axis rotation, mirror or scaling matrix. They apply it to
 * any item that is an Entity.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public static class TransformExtensions
    {
        /// <summary>
        /// Evaluated lazily: nothing is transformed until the result is enumerated, and each new
        /// enumeration transforms the points again.
        /// </summary>
        public static IEnumerable<Point3d> Transforms(this List<Point3d> pts, params Matrix3d[] m3ds)
        {
            foreach (var p in pts)
                yield return p.Transforms(m3ds);
        }

        public static IEnumerable<Point3d> Transforms(this IEnumerable<Point3d> pts, IEnumerable<Matrix3d> m3ds)
        {
            foreach (var p in pts)
                yield return p.Transforms(m3ds);
        }
        /// <summary>
        /// Matrices are applied left to right, and order matters. A displacement by (1,0,0)
        /// followed by scaling by 2 about the origin sends (0,0,0) to (2,0,0), while the reverse
        /// order gives (1,0,0).
        /// </summary>
        public static Point3d Transforms(this Point3d pt, IEnumerable<Matrix3d> m3ds)
        {
            var p = pt;
            foreach (var m in m3ds)
                p = p.TransformBy(m);
            return p;
        }

        /// <summary>
        /// Extents3d is a struct, so it is taken by reference and the caller's value is the one
        /// transformed.
        /// </summary>
        public static void Transforms(this ref Extents3d pt, params Matrix3d[] m3ds)
        {
            foreach (var m in m3ds)
                pt.TransformBy(m);
        }
        /// <summary>
        /// The caller's extents are taken by reference, so the transformed extents reach the
        /// caller.
        /// </summary>
        public static void Transforms(this ref Extents3d pt, IEnumerable<Matrix3d> m3ds)
        {
            foreach (var m in m3ds)
                pt.TransformBy(m);
        }

        public static Point3d Transforms(this Point3d pt, params Matrix3d[] m3ds)
        {
            var p = pt;
            foreach (var m in m3ds)
                p = p.TransformBy(m);
            return p;
        }

        public static void Transforms<T>(this T pt, params Matrix3d[] m3ds) where T : Entity
        {
            foreach (var m in m3ds)
                pt.TransformBy(m);
        }

        public static void Transforms<T>(this T pt,IEnumerable<Matrix3d> m3ds) where T : Entity
        {
            // A null or empty sequence leaves the entity untouched.
            if (m3ds == null || !m3ds.Any()) return;
            foreach (var m in m3ds)
                pt.TransformBy(m);
        }

        public static void Transforms<T>(this IEnumerable<T> cs, params Matrix3d[] m3ds) where T : Entity
        {
            // The guard runs before cs is enumerated, so with no matrices the entities are never
            // visited. Otherwise each entity receives every matrix in turn.
            if (m3ds == null || !m3ds.Any()) return;
            foreach (var c in cs)
                c.Transforms(m3ds);
        }

        public static void Transforms<T>(this IEnumerable<T> cs, IEnumerable<Matrix3d> m3ds) where T : Entity
        {
            if (m3ds == null || !m3ds.Any()) return;
            foreach (var c in cs)
                c.Transforms(m3ds);
        }

        public static void Move<T>(this IEnumerable<T> cs, Vector3d v3d) where T : Entity
        {
            foreach (var o in cs)
            {
                if (o is Entity e) e.Move(v3d);
            }
        }

        public static void Rotate<T>(this IEnumerable<T> cs, Point3d pt, double angle) where T : Entity
        {
            // The angle is in radians about the Z axis through pt. One matrix is built and shared
            // by all entities.
            var m = Matrix3d.Rotation(angle, Vector3d.ZAxis, pt);
            foreach (var o in cs)
            {
                if (o is Entity e) e.TransformBy(m);
            }
        }
        public static void Move<T>(this IEnumerable<T> cs, double x, double y = 0.0, double z = 0.0) where T : Entity
        {
            foreach (var o in cs)
            {
                // A new displacement matrix is built for each entity, and each one moves its
                // entity by the vector (x, y, z).
                if (o is Entity e) e.TransformBy(Matrix3d.Displacement(new Vector3d(x, y, z)));
            }
        }
        public static void Move(this Curve c, Point3d pt)
        {
            // Moves the curve so that its closest point to pt lands on pt. Extend is true, so that
            // point may lie on the curve's extension. For a line from (0,0,0) to (10,0,0) and pt
            // (20,3,0), the closest point is (20,0,0) and the curve moves by (0,3,0).
            c.Move(c.GetClosestPointTo(pt, true), pt);
        }
        public static void Move(this DBObject d, double x, double y = 0.0, double z = 0.0)
        {
            if (d is Entity e) e.TransformBy(Matrix3d.Displacement(new Vector3d(x, y, z)));
        }
        public static void Move(this DBObject d, Vector3d v3d)
        {
            if (d is Entity e) e.TransformBy(Matrix3d.Displacement(v3d));
        }
        public static void Move(this DBObject d, Point3d p1, Point3d p2)
        {
            // The displacement is the vector from p1 to p2, so moving from (1,1,0) to (4,5,0)
            // shifts the entity by (3,4,0).
            if (d is Entity e) e.TransformBy(Matrix3d.Displacement(p1.GetVectorTo(p2)));
        }
        public static void Mirroring(this DBObject d, Point3d p1, Point3d p2)
        {
            // Reflects the entity about the 3D line through p1 and p2.
            if (d is Entity e) e.TransformBy(Matrix3d.Mirroring(new Line3d(p1, p2)));
        }
        public static void Rotate(this DBObject d, Point3d center, double angle)
        {
            if (d is Entity e) e.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, center));
        }
        public static void Scale(this DBObject d, Point3d center, double scale)
        {
            // Scales uniformly about center: a point 3 units from center ends up 6 units away when
            // scale is 2.
            if (d is Entity e) e.TransformBy(Matrix3d.Scaling(scale, center));
        }
    }
}
