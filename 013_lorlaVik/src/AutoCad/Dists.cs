/*
 * Measures distances between drawing objects and points, and uses them to pick the nearest object,
 * every object within a range, or the first object on a point. BasePoint reduces an object to one
 * point: for a curve the closest point to the query, for a block reference its insertion point,
 * for text its geometric centre. DistToObject iterates closest points between two curves and
 * otherwise falls back to base points. The collection helpers read objects as given, except the
 * ObjectId overload of Nearest, which opens each id in its own transaction on the working
 * database.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class Dists
    {
        /// <summary>
        /// The type checks are exact, so types derived from BlockReference or DBText are reported
        /// as unsupported and give the default origin point.
        /// </summary>
        private static Point3d BasePoint(this DBObject obj, Point3d givenPt)
        {
            Point3d basePt = new Point3d();
            var crv = obj as Curve;
            if (crv != null)
            {
                return crv.GetClosestPointTo(givenPt, false);
            }
            else if (obj.GetType() == typeof(BlockReference))
            {
                BlockReference br = obj as BlockReference;
                return br.Position;
            }
            else if (obj.GetType() == typeof(DBText))
            {
                return obj.GeometryCenter();
            }
            else
            {
                ("Objecttype was not supported: " + obj.GetType()?.ToString()).Msg("");
                return basePt;
            }
        }

        public static double DistToPoint(this DBObject obj, Point3d wcs_pt)
        {
            Point3d basePt = obj.BasePoint(wcs_pt);

            return basePt.DistanceTo(wcs_pt);
        }

        /// <summary>
        /// Non-curves are reduced through BasePoint with an origin query point, which only curves
        /// would use.
        /// </summary>
        public static double DistToObject(DBObject obj1, DBObject obj2)
        {
            Curve crv1 = obj1 as Curve;
            Curve crv2 = obj2 as Curve;
            double dst;
            if (crv1 != null && crv2 != null)
            {
                // Alternates closest-point lookups between the curves from crv1's start, for at
                // most five more rounds or until the point stops moving. The result is a local
                // estimate and may exceed the true minimum on curved or crossing shapes.
                Point3d topt = crv1.StartPoint;

                Point3d frompt = crv2.GetClosestPointTo(topt, false);
                Point3d otherpoint = crv1.GetClosestPointTo(frompt, false);
                int cont = 0;
                while (otherpoint.DistanceTo(topt) > 0 && cont++ < 5)
                {
                    topt = otherpoint;
                    frompt = crv2.GetClosestPointTo(topt, false);
                    otherpoint = crv1.GetClosestPointTo(frompt, false);
                }

                dst = otherpoint.DistanceTo(frompt);
                return dst;
            }
            else if (crv1 != null)
            {
                Point3d pt2 = obj2.BasePoint(new Point3d());

                return crv1.MinDist(pt2);
            }
            else if (crv2 != null)
            {
                Point3d pt1 = obj1.BasePoint(new Point3d());

                return crv2.MinDist(pt1);
            }
            else
            {
                Point3d pt1 = obj1.BasePoint(new Point3d());
                Point3d pt2 = obj2.BasePoint(new Point3d());

                return pt1.DistanceTo(pt2);
            }
        }

        public static DBObject Nearest(this DBObjectCollection dbs, Point3d wcs_pt)
        {
            if (dbs == null || dbs.Count == 0) return null;
            DBObject near = dbs[0];

            // Starting at 100000 means an object farther than that is never chosen, and the first
            // element is then returned anyway.
            double min = 100000;
            foreach (DBObject ent in dbs)
            {
                var dst = ent.DistToPoint(wcs_pt);
                if (dst < min && dst >= 0)
                {
                    min = dst;
                    near = ent;
                }
            }
            return near;
        }

        /// <summary>
        /// With nospace set, Null is returned unless the nearest distance is within tolerance; an
        /// exact zero ends the search early. Ids are opened for read only, in a transaction that is
        /// never committed.
        /// </summary>
        public static ObjectId Nearest(Point3d wcs_pt, ObjectIdCollection ids, bool nospace = false, double tolerance = 0.00000001)
        {
            if (ids == null || ids.Count == 0) return ObjectId.Null;
            ObjectId near = ObjectId.Null;
            double min = 100000;
            using (var tr = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())

                foreach (ObjectId item in ids)
                {
                    DBObject ent = tr.GetObject(item, OpenMode.ForRead);
                    var dst = ent.DistToPoint(wcs_pt);
                    if (dst < min && dst >= 0)
                    {
                        min = dst;
                        near = item;
                        if (min == 0)
                        {
                            break;
                        }
                    }
                }
            if (nospace && min > tolerance) return ObjectId.Null;
            return near;
        }
        /// <summary>
        /// Keeps objects strictly closer than neardst, in collection order; the overload below
        /// measures from the segment p1–p2 instead of a point.
        /// </summary>
        public static DBObjectCollection NearThan(Point3d wcs_pt, DBObjectCollection dbs, double neardst = 1)
        {
            var collection = new DBObjectCollection();
            if (dbs == null || dbs.Count == 0) return collection;


            foreach (DBObject ent in dbs)
            {
                var dst = ent.DistToPoint(wcs_pt);
                if (dst < neardst && dst >= 0)
                    collection.Add(ent);
            }
            return collection;
        }
        public static DBObjectCollection NearThan(Point3d p1, Point3d p2, DBObjectCollection dbs, double neardst = 1)
        {
            var collection = new DBObjectCollection();
            if (dbs == null || dbs.Count == 0) return collection;

            var line = new Line(p1, p2);
            foreach (DBObject ent in dbs)
            {
                var dst = DistToObject(line, ent);
                if (dst < neardst && dst >= 0)
                    collection.Add(ent);
            }
            return collection;
        }
        /// <summary>
        /// Returns the first object in collection order whose base point lies within tolerance, or
        /// null if none does.
        /// </summary>
        public static DBObject OnCurve(Point3d wcs_pt, DBObjectCollection dbs, double tolerance = 0.0001)
        {
            DBObject ent = null;

            foreach (DBObject entx in dbs)
            {
                var dst = entx.DistToPoint(wcs_pt);
                if (dst < tolerance)
                {
                    ent = entx;
                    break;
                }
            }
            return ent;
        }

    }
}
