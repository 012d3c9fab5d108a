/*
 * Extension methods that let AutoCAD object collections, lists and id sets be filtered, copied,
 * merged, moved, exploded and opened much like LINQ sequences. Many start by turning a
 * DBObjectCollection into a List<DBObject> with ToList() and then filter by runtime type through
 * the Where<T> and ToList<T> overloads. The geometric helpers (Move, Rotate, TransformBy,
 * SetLayer, Coordinates) act only on the Entity members that get through that filter. The
 * overloads that take a Transaction return an empty list, or do nothing, when it is null or
 * disposed. Erase and TransformBy expect the objects to be open for write already.
 */
namespace lorlaVik.AutoCad;
public static class DBObjectCollectionExtensions
{
    #region IEnumerable

    /// <summary>
    /// Count() runs over the source once and ToList runs over it again, so a lazy query is
    /// evaluated twice. Each object must already be open for write before it is erased.
    /// </summary>
    public static void Erase<T>(this IEnumerable<T> ss) where T : DBObject
    {
        if (ss is null || ss.Count()==0) return;
        else ss.ToList<T>().ForEach(o => o.Erase()); ;
    }
    #endregion
    #region DBO

    /// <summary>
    /// Erases each member in index order. The collection itself still holds the erased objects
    /// afterwards.
    /// </summary>
    public static void Erase(this DBObjectCollection dbs)
    {
        if (dbs is null || dbs.Count == 0) return;
        else for (int i = 0; i < dbs.Count; i++) dbs[i].Erase();
    }

    /// <summary>
    /// Removes each given object that the collection holds and skips objects that are not present.
    /// A null or empty collection returns before ss is enumerated.
    /// </summary>
    public static void Remove<T>(this DBObjectCollection dbs, IEnumerable<T> ss) where T : DBObject
    {
        if (dbs is null || dbs.Count == 0) return;
        foreach (var s in ss) if (dbs.Contains(s)) dbs.Remove(s);
    }

    /// <summary>
    /// Params form of the overload above, with the same Contains check before each Remove.
    /// </summary>
    public static void Remove<T>(this DBObjectCollection dbs, params T[] ss) where T : DBObject
    {
        if (dbs is null || dbs.Count == 0) return;
        foreach (var s in ss) if (dbs.Contains(s)) dbs.Remove(s);
    }
    
    /// <summary>
    /// Index-aware filter: the predicate gets each member cast to TSource together with its
    /// position, counting from 0. Every member must convert to TSource, because the cast throws
    /// otherwise.
    /// </summary>
    public static IEnumerable<TSource> Where<TSource>(this DBObjectCollection dbs, Func<TSource, int, bool> predicate)
    {
        List<TSource> fg = new();
        int i = 0;
        foreach (var ent in dbs)
            if (predicate.Invoke((TSource)(object)ent, i++))
                fg.Add((TSource)(object)ent);
        return fg;
    }

    /// <summary>
    /// With no predicate, returns the members whose runtime type is T. With a predicate, returns
    /// only the T members it accepts. For example, Where&lt;Line&gt;() on [Line, Circle, Line]
    /// returns both lines in order. A null or empty list gives an empty list.
    /// </summary>
    public static List<T> Where<T>(this List<DBObject> dbs, Func<T, bool> predicate = null)
    {
        List<T> fg = new();
        if (dbs is null || dbs.Count == 0) return fg;
        foreach (var ent in dbs)
            if (predicate is null && ent is T)
                fg.Add((T)(object)ent);
            else if (predicate is not null && ent is T t && predicate.Invoke(t))
                fg.Add(t);
        return fg;
    }

    /// <summary>
    /// Same filter as the List&lt;DBObject&gt; overload, for a list of entities.
    /// </summary>
    public static List<T> Where<T>(this List<Entity> dbs, Func<T, bool> predicate = null)
    {
        List<T> fg = new();
        if (dbs is null || dbs.Count == 0) return fg;
        foreach (var ent in dbs)
            if (predicate is null && ent is T)
                fg.Add((T)(object)ent);
            else if (predicate is not null && ent is T t && predicate.Invoke(t))
                fg.Add(t);
        return fg;
    }

    /// <summary>
    /// Same filter as the List&lt;DBObject&gt; overload, for a list of curves.
    /// </summary>
    public static List<T> Where<T>(this List<Curve> dbs, Func<T, bool> predicate = null)
    {
        List<T> fg = new();
        if (dbs is null || dbs.Count == 0) return fg;
        foreach (var ent in dbs)
            if (predicate is null && ent is T)
                fg.Add((T)(object)ent);
            else if (predicate is not null && ent is T t && predicate.Invoke(t))
                fg.Add(t);
        return fg;
    }

    /// <summary>
    /// Returns the first member that is a T and that also passes the predicate when one is given.
    /// Returns default(T), which is null for reference types, when nothing matches or the list is
    /// null or empty.
    /// </summary>
    public static T FirstOrDefault<T>(this List<DBObject> dbs, Func<T, bool> predicate = null)
    {
        T fg = default(T);
        if (dbs is null || dbs.Count == 0) return fg;
        foreach (var ent in dbs)
            if (predicate is null && ent is T)
                return (T)(object)ent;
            else if (predicate is not null && ent is T t && predicate.Invoke(t))
                return t;
        return fg;
    }

    public static T FirstOrDefault<T>(this List<Entity> dbs, Func<T, bool> predicate = null)
    {
        T fg = default(T);
        if (dbs is null || dbs.Count == 0) return fg;
        foreach (var ent in dbs)
            if (predicate is null && ent is T)
                return (T)(object)ent;
            else if (predicate is not null && ent is T t && predicate.Invoke(t))
                return t;
        return fg;
    }

    public static T FirstOrDefault<T>(this List<Curve> dbs, Func<T, bool> predicate = null)
    {
        T fg = default(T);
        if (dbs is null || dbs.Count == 0) return fg;
        foreach (var ent in dbs)
            if (predicate is null && ent is T)
                return (T)(object)ent;
            else if (predicate is not null && ent is T t && predicate.Invoke(t))
                return t;
        return fg;
    }

    /// <summary>
    /// Converts to a typed list with ToList&lt;T&gt; first, so only T members reach the loop and
    /// the predicate.
    /// </summary>
    public static T FirstOrDefault<T>(this DBObjectCollection dbs, Func<T, bool> predicate = null)
    {
        T fg = default(T);
        if (dbs is null || dbs.Count == 0) return fg;
        var dbos = dbs.ToList<T>();
        foreach (var ent in dbos)
            if (predicate is null && ent is T)
                return (T)(object)ent;
            else if (predicate is not null && predicate.Invoke((T)(object)ent))
                return (T)(object)ent;
        return fg;
    }

    /// <summary>
    /// The predicate sees each member as object, and with no predicate the first member is returned
    /// whatever its type.
    /// </summary>
    public static DBObject FirstOrDefault(this DBObjectCollection dbs, Func<object, bool> predicate = null)
    {
        object fg = default(DBObject);
        if (dbs is null || dbs.Count == 0) return (DBObject)fg;
        foreach (var ent in dbs)
            if (predicate is null)
                return (DBObject)ent;
            else if (predicate is not null && predicate.Invoke((DBObject)ent))
                return (DBObject)ent;
        return (DBObject)fg;
    }

    /// <summary>
    /// Returns the first member of type T, or default(T) when there is none.
    /// </summary>
    public static T FirstOrDefault<T>(this DBObjectCollection dbs)
    {
        T fg = default(T);
        if (dbs is null || dbs.Count == 0) return fg;
        var dbos = dbs.ToList<T>();
        foreach (var ent in dbos)
            if (ent is T)
                return (T)(object)ent;
        return fg;
    }

    /// <summary>
    /// Replace and SwapTextstring use this typed filter with a DBText lambda. Attribute definitions
    /// and references derive from DBText, so they are picked up too.
    /// </summary>
    public static List<T> Where<T>(this DBObjectCollection dbs, Func<T, bool> predicate = null) where T : DBObject
    {
        List<T> fg = new();
        if (dbs is null || dbs.Count==0) return fg;
        foreach (var ent in dbs)
            if(predicate is null && ent is T)
                fg.Add((T)ent);
            else if(predicate is not null && ent is T t && predicate.Invoke(t)) 
                fg.Add(t);
        return fg;
    }

    /// <summary>
    /// Keeps only members whose runtime type equals tp exactly, so subclasses are left out. For
    /// example, filtering by typeof(Curve) returns nothing for a collection of Lines and Arcs.
    /// </summary>
    public static DBObjectCollection Where(this DBObjectCollection dbs, Type tp)
    {
        DBObjectCollection fg = new();
        if (dbs is null || dbs.Count == 0) return fg;
        foreach (var ent in dbs)
            if (ent.GetType() == tp)
                fg.Add(ent);
        return fg;
    }

    /// <summary>
    /// Applies Replace(strs) to every DBText member. The null test in the lambda lets every DBText
    /// found by the typed filter through.
    /// </summary>
    public static void Replace(this DBObjectCollection dbs, params string[] strs)
    {
        if (dbs is null || dbs.Count==0) return;
        var texts = dbs.Where((DBText t) => t is not null).ToList();
        foreach (var t in texts) t.Replace(strs);
    }

    public static void Replace<T>(this List<T> dbs, params string[] strs) where T : DBText
    {
        if (dbs is null || dbs.Count == 0) return;
        foreach (var t in dbs) t.Replace(strs);
    }

    public static void ReplaceIgnoreCase<T>(this List<T> dbs, params string[] strs) where T : DBText
    {
        if (dbs is null || dbs.Count == 0) return;
        foreach (var t in dbs) t.ReplaceIgnoreCase(strs);
    }

    /// <summary>
    /// Swaps the text of the first DBText whose string is txt1 with the first whose string is txt2,
    /// so texts "A" and "B" become "B" and "A". When txt1 equals txt2, both lookups find the same
    /// object and nothing changes. Both strings must be present; a missing one leaves t1 or t2 null
    /// before its TextString is read.
    /// </summary>
    public static void SwapTextstring(this DBObjectCollection dbs, string txt1, string txt2)
    {
        if (dbs is null || dbs.Count == 0) return;
        var texts = dbs.Where((DBText t) => t is not null).ToList();
        var t1 = texts.FirstOrDefault((DBText t) => t.TextString == txt1);
        var t2 = texts.FirstOrDefault((DBText t) => t.TextString == txt2);
        string tmp1 = t1.TextString, tmp2 = t2.TextString;
        t1.TextString = tmp2;
        t2.TextString = tmp1;
    }

    /// <summary>
    /// Vertical size of the entity's geometric extents; a non-entity gives 0. For example, extents
    /// (1,2)-(4,7) give 5.
    /// </summary>
    public static double Height(this DBObject d)
    {
        if (d is not Entity e) return 0;
        var kz = e.GeometricExtents;
        return kz.MaxPoint.Y - kz.MinPoint.Y;
    }

    /// <summary>
    /// Horizontal counterpart of Height: extents (1,2)-(4,7) give 3.
    /// </summary>
    public static double Width(this DBObject d)
    {
        if (d is not Entity e) return 0;
        var kz = e.GeometricExtents;
        return kz.MaxPoint.X - kz.MinPoint.X;
    }

    /// <summary>
    /// Appends a copy of the entity transformed by mflip and then by m3d, and returns its id. For a
    /// Line longer than 0.25, a second copy transformed only by mflip025 is appended too, so the
    /// result holds one or two ids. Null or non-entity input gives an empty collection, and the
    /// source object is left as it is.
    /// </summary>
    public static ObjectIdCollection Mirror(this DBObject d, Matrix3d m3d, Matrix3d mflip, Matrix3d mflip025)
    {
        ObjectIdCollection ids = new();
        if (d is null) return ids;
        if (d is Entity e)
        {
            var o = d.ObjectId;
            Entity copy = o.Clone() as Entity;
            // The order matters: applying mflip and then m3d is the same as one transform by m3d *
            // mflip.
            copy.TransformBy(mflip);
            copy.TransformBy(m3d);
            ids.Add(copy.ToDatabase());
            if (d is Line ln && ln.Length > 0.25)
            {
                Entity copy1 = o.Clone() as Entity;
                copy1.TransformBy(mflip025);
                ids.Add(copy1.ToDatabase());
            }
        }
        return ids;
    }

    /// <summary>
    /// Appends a copy transformed by mflip and then m3d, and returns its id. For a Line longer than
    /// .25, the source line is also erased and a new clone of it is appended; that clone's id is
    /// not in the returned collection.
    /// </summary>
    public static ObjectIdCollection Mirror(this DBObject d, Matrix3d mflip, Matrix3d m3d)
    {
        ObjectIdCollection ids = new();
        if (d is null) return ids;
        if (d is Entity e)
        {
            var o = d.ObjectId;
            Entity copy = o.Clone() as Entity;
            copy.TransformBy(mflip);
            copy.TransformBy(m3d);
            ids.Add(copy.ToDatabase());
            if (d is Line ln && ln.Length > .25)
            {
                ln.Erase();
                o.Clone<Line>().ToDatabase();
            }
        }
        return ids;
    }

    /// <summary>
    /// Finds where the infinite lines through p1-p2 and p3-p4 cross in the XY plane, using the
    /// determinant formula. Z inputs are ignored and the result has Z 0. Example: p1 (0,0), p2
    /// (2,2), p3 (0,2) and p4 (2,0) give d = -8 and xi = yi = (-8)/(-8) = 1, so the result is
    /// (1,1,0). The point can lie outside both segments.
    /// </summary>
    public static Point3d Intersect(Point3d p1, Point3d p2, Point3d p3, Point3d p4)
    {
        var x0 = p1.X;
        var y0 = p1.Y;
        var x1 = p2.X;
        var y1 = p2.Y;
        var x2 = p3.X;
        var y2 = p3.Y;
        var x3 = p4.X;
        var y3 = p4.Y;

        // d is the 2D cross product of the two direction vectors and is zero exactly when the
        // lines are parallel. Dividing by it then gives infinity or NaN, not an exception.
        var d = (x0 - x1) * (y2 - y3) - (y0 - y1) * (x2 - x3);
        var xi = ((x2 - x3) * (x0 * y1 - y0 * x1) - (x0 - x1) * (x2 * y3 - y2 * x3)) / d;
        var yi = ((y2 - y3) * (x0 * y1 - y0 * x1) - (y0 - y1) * (x2 * y3 - y2 * x3)) / d;
        return new Point3d(xi, yi, 0);
    }
    #endregion
    #region Collection to List
    /// <summary>
    /// Copies the references, in sequence order, into a new DBObjectCollection.
    /// </summary>
    public static DBObjectCollection ToCollection(this IEnumerable<DBObject> dbs)
    {
        DBObjectCollection fg = new();
        dbs.ToList<DBObject>().ForEach(o => fg.Add(o));
        return fg;
    }

    /// <summary>
    /// Appends the T members of thatdbs that the list does not already hold, matching by ObjectId
    /// rather than by reference. Objects that are not in a database all have ObjectId.Null and so
    /// count as duplicates of each other; only the first such object is added.
    /// </summary>
    public static void Add<T>(this List<T> dbs, DBObjectCollection thatdbs) where T : DBObject
    {
        if (thatdbs is null || thatdbs.Count == 0) return;
        foreach (var obj in thatdbs.ToList<T>())
        {
            var count = dbs.Where((DBObject o) => o.ObjectId == obj.ObjectId).Count();
            if (count == 0) dbs.Add(obj);
        }
    }

    /// <summary>
    /// Returns the member at the highest index, or null for a null or empty collection.
    /// </summary>
    public static DBObject LastOrDefault(this DBObjectCollection dbs)
    {
        if (dbs is null || dbs.Count == 0) return null;
        return dbs[dbs.Count - 1];
    }
    #endregion
    #region Coordinates and Move
    /// <summary>
    /// Shifts every Entity member by (x, y, z), and ToList&lt;Entity&gt; skips members that are not
    /// entities. For example, Move(5) moves 5 units along X only.
    /// </summary>
    public static void Move(this DBObjectCollection dbs, double x, double y = 0, double z = 0)
    {
        if (dbs is null || dbs.Count == 0) return;
        dbs.ToList<Entity>().ForEach(e => e.TransformBy(Matrix3d.Displacement(new Vector3d(x, y, z))));
    }

    /// <summary>
    /// Moves by the vector from p1 to p2: p1 (1,1,0) and p2 (4,5,0) shift everything by (3,4,0).
    /// </summary>
    public static void Move(this DBObjectCollection dbs, Point3d p1, Point3d p2)
    {
        if (dbs is null || dbs.Count == 0) return;
        var m3d = Matrix3d.Displacement(p1.GetVectorTo(p2));
        dbs.ToList<Entity>().ForEach(o => o.TransformBy(m3d));
    }

    public static void Move(this DBObjectCollection dbs, Vector3d v3d)
    {
        if (dbs is null || dbs.Count == 0) return;
        var m3d = Matrix3d.Displacement(v3d);
        dbs.ToList<Entity>().ForEach(o => o.TransformBy(m3d));
    }

    /// <summary>
    /// Treats the point as a vector from the origin, so Move(new Point3d(2,3,0)) shifts everything
    /// by (2,3,0).
    /// </summary>
    public static void Move(this DBObjectCollection dbs, Point3d v3d)
    {
        if (dbs is null || dbs.Count == 0) return;
        var m3d = Matrix3d.Displacement(Point3d.Origin.GetVectorTo(v3d));
        dbs.ToList<Entity>().ForEach(o => o.TransformBy(m3d));
    }

    /// <summary>
    /// Rotates every entity by angle, in radians, around the Z axis through pt. A positive angle
    /// turns counterclockwise when seen from +Z.
    /// </summary>
    public static void Rotate(this DBObjectCollection dbs, Point3d pt, double angle)
    {
        if (dbs is null || dbs.Count == 0) return;
        var m3d = Matrix3d.Rotation(angle, Vector3d.ZAxis, pt);
        dbs.ToList<Entity>().ForEach(o => o.TransformBy(m3d));
    }

    public static void TransformBy(this DBObjectCollection dbs, Matrix3d m3d)
    {
        if (dbs is null || dbs.Count == 0) return;
        dbs.ToList<Entity>().ForEach(o => o.TransformBy(m3d));
    }

    /// <summary>
    /// Puts every entity member on layer la through Entity.SetLayer, which goes through
    /// BEXT.AddLayerToDb when the current database's layer table lacks that name.
    /// </summary>
    public static void SetLayer(this DBObjectCollection dbs, string la)
    {
        if (dbs is null || dbs.Count == 0) return;
        dbs.ToList<Entity>().ForEach(o => o.SetLayer(def: la));
    }

    /// <summary>
    /// Copies each element with DBObject.Clone and casts the copy back to T.
    /// </summary>
    public static List<T> Clone<T>(this List<T> dbs) where T : DBObject
    {
        List<T> rdbs = new();
        foreach (var d in dbs) rdbs.Add((T)d.Clone());
        return rdbs;
    }

    /// <summary>
    /// Converts to a list, clones each element and builds a new collection, so the result holds
    /// copies in the original order.
    /// </summary>
    public static DBObjectCollection Clone(this DBObjectCollection dbs)
    {
        return dbs.ToList<DBObject>().Clone().ToCollection();
    }
    #endregion
    #region PromptData
    /// <summary>
    /// Collects the id of each selected entity. A null or empty selection set gives an empty
    /// collection.
    /// </summary>
    public static ObjectIdCollection IDS(this SelectionSet ss)
    {
        ObjectIdCollection ids = new();
        if (ss is null || ss.Count == 0) return ids;
        ss.ScanSelectedEntity(o => ids.Add(o.ObjectId));
        return ids;
    }

    /// <summary>
    /// Returns an empty collection unless the prompt ended with status OK, for example when the
    /// user cancelled.
    /// </summary>
    public static ObjectIdCollection IDS(this PromptSelectionResult ss)
    {
        ObjectIdCollection ids = new();
        if (ss is null || ss.Status != PromptStatus.OK) return ids;
        ss.Value.ScanSelectedEntity(o => ids.Add(o.ObjectId));
        return ids;
    }

    /// <summary>
    /// Adds each object that is not already held by reference. The early return only looks at the
    /// first argument, so if the first object is null nothing is added, even when later ones are
    /// set.
    /// </summary>
    public static void Add(this DBObjectCollection dbs, params DBObject[] prs)
    {
        if (prs.Length == 0 || prs[0] is null) return;
        foreach (var pr in prs)
            if (!dbs.Contains(pr)) dbs.Add(pr);
    }

    /// <summary>
    /// Unlike the params overload and the collection overload, this one has no Contains check: the
    /// lambda binds to the collection's own Add, so duplicates are appended.
    /// </summary>
    public static void Add(this DBObjectCollection dbs, IEnumerable<DBObject> prs)
    {
        if (prs is null || prs.Count() == 0) return;
        prs.ToList<DBObject>().ForEach(pr => dbs.Add(pr));
    }

    /// <summary>
    /// Adds each member of dbs0 that dbs does not already hold by reference. The result keeps dbs's
    /// order, followed by the new members.
    /// </summary>
    public static void Add(this DBObjectCollection dbs, DBObjectCollection dbs0)
    {
        if (dbs0 is null || dbs0.Count == 0) return;
        dbs0.ToList<DBObject>().ForEach(re =>
        {
            if (!dbs.Contains(re)) dbs.Add(re);
        });
    }
    #endregion
    #region Extents Ids
    /// <summary>
    /// Opens each id with GetDBObject and measures all of them together with the collection
    /// overload, excluding no types.
    /// </summary>
    public static Extents3d GetExtents(this List<ObjectId> ids)
    {
        DBObjectCollection dbs = new();
        ids.ForEach(o => dbs.Add(o.GetDBObject()));
        return dbs.GetExtents();
    }

    /// <summary>
    /// Wraps the entities in a temporary collection, which the using declaration disposes once the
    /// extents have been read.
    /// </summary>
    public static Extents3d GetExtents(this IEnumerable<Entity> dbs)
    {
        using var obj = dbs.ToCollection();
        return obj.GetExtents();
    }

    /// <summary>
    /// Returns the smallest box covering every Entity member that has Bounds and whose runtime type
    /// is not in excepts. Each axis is widened on its own, so extents (0,0)-(2,1) and (1,-1)-(3,0)
    /// give (0,-1)-(3,1). When nothing is accepted, the start values stay: 1E19 as the minimum and
    /// -1E19 as the maximum on each axis.
    /// </summary>
    public static Extents3d GetExtents(this DBObjectCollection dbs, params Type[] excepts)
    {
        Point3d minPoint = new Point3d(1E19, 1E19, 1E19);
        Point3d maxPoint = new Point3d(-1E19, -1E19, -1E19);
        foreach (var db in dbs)
        {
            var accept = true;
            // Entities without bounds are skipped before GeometricExtents is read.
            if (db is not Entity ent || !ent.Bounds.HasValue) continue;
            accept = true;
            // The types are matched exactly, so excluding typeof(Curve) does not exclude Line or
            // Arc.
            foreach (var tp in excepts)
                if (db.GetType() == tp) { accept = false; break; }
            if (!accept) continue;
            var ext = ent.GeometricExtents;
            if (minPoint.X > ext.MinPoint.X)
                minPoint = new Point3d(ext.MinPoint.X, minPoint.Y, minPoint.Z);
            if (minPoint.Y > ext.MinPoint.Y)
                minPoint = new Point3d(minPoint.X, ext.MinPoint.Y, minPoint.Z);
            if (minPoint.Z > ext.MinPoint.Z)
                minPoint = new Point3d(minPoint.X, minPoint.Y, ext.MinPoint.Z);
            if (maxPoint.X < ext.MaxPoint.X)
                maxPoint = new Point3d(ext.MaxPoint.X, maxPoint.Y, maxPoint.Z);
            if (maxPoint.Y < ext.MaxPoint.Y)
                maxPoint = new Point3d(maxPoint.X, ext.MaxPoint.Y, maxPoint.Z);
            if (maxPoint.Z < ext.MaxPoint.Z)
                maxPoint = new Point3d(maxPoint.X, maxPoint.Y, ext.MaxPoint.Z);
        }
        return new Extents3d(minPoint, maxPoint);
    }
    #endregion
    #region Coordinates
    /// <summary>
    /// Gathers each entity's points from GetCoordinates into one point collection, in collection
    /// order.
    /// </summary>
    public static Point3dCollection Coordinates(this DBObjectCollection dbs)
    {
        Point3dCollection pts = new();
        if (dbs is null || dbs.Count == 0) return pts;
        dbs.ToList<Entity>().ForEach(d => pts.AddP(d.GetCoordinates()));
        return pts;
    }

    public static List<Point3d> Coordinates(this List<Curve> cvs)
    {
        List<Point3d> pts = new();
        if (cvs is null || cvs.Count == 0) return pts;
        cvs.ForEach(d => pts.AddP(d.GetCoordinates()));
        return pts;
    }

    /// <summary>
    /// Groups all entity coordinates with Cluster(3, tol) and returns one point from each group
    /// that has a single member. Empty input, or entities that yield no coordinates, give an empty
    /// result.
    /// </summary>
    public static Point3dCollection LonelyPoints(this DBObjectCollection dbs, double tol = 0.001)
    {
        var lonelys = new Point3dCollection();
        if (dbs is null || dbs.Count == 0) return lonelys; 
        var pts = dbs.Coordinates();
        if (pts is null || pts.Count == 0) return lonelys;
        var rpts = pts.Clone().ToList().Cluster(3, tol);
        foreach (var rpt in rpts)
        {
            if (rpt.Count > 1) continue;
            lonelys.Add(rpt.FirstOrDefault());
        }
        return lonelys;
    }
    #endregion
    #region Explode Erase
    /// <summary>
    /// Explodes each entity member with Entity.Explode and merges the pieces through the Add
    /// overload that checks Contains, so a piece already collected is not added again. Members that
    /// are not entities add nothing.
    /// </summary>
    public static DBObjectCollection Explode(this DBObjectCollection dbs)
    {
        var nedbs = new DBObjectCollection();
        if (dbs is null || dbs.Count == 0) return nedbs;
        dbs.ToList().ForEach(g =>
        {
            if (g is Entity e) nedbs.Add(e.Explode());
        });
        return nedbs;
    }

    /// <summary>
    /// Explodes each entity and keeps only the pieces of type T. Elements that are not entities are
    /// skipped.
    /// </summary>
    public static List<T> Explode<T>(this List<T> dbs) where T : DBObject
    {
        List<T> nedbs = new();
        if (dbs is null || dbs.Count == 0) return nedbs;
        dbs.ForEach(g =>
        {
            if (g is Entity e) nedbs.AddRange(e.Explode<T>());
        });
        return nedbs;
    }

    /// <summary>
    /// Same as the list overload, for any sequence; the sequence is turned into a list first.
    /// </summary>
    public static List<T> Explode<T>(this IEnumerable<T> dbs) where T : DBObject
    {
        List<T> nedbs = new();
        if (dbs is null || dbs.Count() == 0) return nedbs;
        dbs.ToList().ForEach(g =>
        {
            if (g is Entity e) nedbs.AddRange(e.Explode<T>());
        });
        return nedbs;
    }

    /// <summary>
    /// Copies the references by index into an array of the same length; the objects themselves are
    /// not cloned.
    /// </summary>
    public static DBObject[] ToArray(this DBObjectCollection dbs)
    {
        DBObject[] objs = new DBObject[dbs.Count];
        for (int i = 0; i < objs.Length; i++) objs[i] = dbs[i];
        return objs;
    }

    public static List<DBObject> ToList(this DBObjectCollection dbs)
    {
        List<DBObject> objs = new List<DBObject>();
        for (int i = 0; i < dbs.Count; i++) objs.Add(dbs[i]);
        return objs;
    }

    /// <summary>
    /// Returns the members whose ObjectId matches none of ds. Objects that are not in a database
    /// all share ObjectId.Null, so one such object in ds drops every non-database member of dbs.
    /// </summary>
    public static DBObjectCollection Skip(this DBObjectCollection dbs, params DBObject[] ds)
    {
        var col = new DBObjectCollection();
        var dslist = ds.ToList<DBObject>();
        for (int i = 0; i < dbs.Count; i++)
        {
            var d = dbs[i];
            if (dslist.Where(f => f.ObjectId == d.ObjectId).FirstOrDefault() is null) col.Add(d);
        }
        return col;
    }

    /// <summary>
    /// Copies the collection to a List&lt;DBObject&gt;, then keeps the members of type T that pass
    /// the predicate when one is given.
    /// </summary>
    public static List<T> ToList<T>(this DBObjectCollection dbs, Func<T, bool> predicate = null)
    {
        var dbso = dbs.ToList();
        return dbso.Where<T>(predicate);
    }

    /// <summary>
    /// Collects the T members with AddInter and then, when a predicate is given, filters that list
    /// with LINQ Where.
    /// </summary>
    public static List<T> ToList<T>(this List<DBObject> dbs, Func<T, bool> predicate = null)
    {
        List<T> objs = new();
        if (dbs is null || dbs.Count == 0) return objs;
        dbs.ForEach(o =>
        {
            if (o is T) objs.AddInter((T)(object)o);
        });
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }

    public static List<T> ToList<T>(this List<Entity> dbs, Func<T, bool> predicate = null)
    {
        List<T> objs = new();
        if (dbs is null || dbs.Count == 0) return objs;
        dbs.ForEach(o =>
        {
            if (o is T) objs.AddInter((T)(object)o);
        });
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }

    public static List<T> ToList<T>(this List<Curve> dbs, Func<T, bool> predicate = null) where T : DBObject
    {
        List<T> objs = new();
        if (dbs is null || dbs.Count == 0) return objs;
        dbs.ForEach(o => { if (o is T) objs.AddInter((T)(object)o); });
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }

    /// <summary>
    /// Opens each id in tr with mode om and keeps the objects of type T, skipping ids that open to
    /// another type. The opened objects are managed by tr and can only be used while it is open.
    /// </summary>
    public static List<T> ToList<T>(this List<ObjectId> ids, Transaction tr, 
        OpenMode om = OpenMode.ForRead, Func<T, bool> predicate = null) where T : DBObject
    {
        var ss = new List<T>();
        if (tr is null || tr.IsDisposed || ids is null || ids.Count == 0) return ss;
        foreach (var id in ids)
        {
            if (tr.GetObject(id, om) is not T t) continue;
            ss.AddInter(t);
        }
        return predicate is null ? ss : ss.Where(predicate).ToList();
    }

    /// <summary>
    /// Same as ToList&lt;T&gt; over a List&lt;ObjectId&gt;.
    /// </summary>
    public static List<T> ToDBS<T>(this List<ObjectId> ids, Transaction tr,
        OpenMode om = OpenMode.ForRead, Func<T,bool> predicate = null) where T : DBObject
    {
        var ss = new List<T>();
        if (tr is null || tr.IsDisposed || ids is null || ids.Count == 0) return ss;
        foreach (var id in ids)
        {
            if (tr.GetObject(id, om) is not T t) continue;
            ss.AddInter(t);
        }
        return predicate is null ? ss : ss.Where(predicate).ToList();
    }

    /// <summary>
    /// The default mode is ForRead. Erase needs write access, so the objects are always opened
    /// ForWrite here, whatever om is.
    /// </summary>
    public static void Erase<T>(this List<ObjectId> ids, Transaction tr,
        OpenMode om = OpenMode.ForRead, Func<T, bool> predicate = null) where T : DBObject
    {
        // Only ids that open to T and pass the predicate are erased. A null or disposed tr erases
        // nothing.
        var dbs = ids.ToDBS<T>(tr, OpenMode.ForWrite, predicate);
        dbs.Erase();
    }

    /// <summary>
    /// ObjectIdCollection form of ToList&lt;T&gt;, with the same skipping of objects that are not
    /// T.
    /// </summary>
    public static List<T> ToList<T>(this ObjectIdCollection ids, Transaction tr,
        OpenMode om = OpenMode.ForRead, Func<T, bool> predicate = null) where T : DBObject
    {
        var objs = new List<T>();
        if (tr is null || tr.IsDisposed || ids is null || ids.Count == 0) return objs;
        foreach (ObjectId id in ids)
        {
            if (tr.GetObject(id, om) is not T t) continue;
            objs.AddInter(t);
        }
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }

    public static List<T> ToDBS<T>(this ObjectIdCollection ids, Transaction tr,
        OpenMode om = OpenMode.ForRead, Func<T, bool> predicate = null) where T : DBObject
    {
        var objs = new List<T>();
        if (tr is null || tr.IsDisposed || ids is null || ids.Count == 0) return objs;
        foreach (ObjectId id in ids)
        {
            if (tr.GetObject(id, om) is not T t) continue;
            objs.AddInter(t);
        }
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }

    #endregion
    /// <summary>
    /// Flattens the collections into one, in list order. The native Add is used, so an object held
    /// by two collections appears twice.
    /// </summary>
    public static DBObjectCollection ToCollection(this List<DBObjectCollection> dbs)
    {
        var dbobj = new DBObjectCollection();
        if (dbs is null || dbs.Count == 0) return dbobj;
        foreach (var col in dbs)
            for (int i = 0; i < col.Count; i++)
                dbobj.Add(col[i]);
        return dbobj;
    }

    /// <summary>
    /// Swaps the references at i and j. Only a null or empty collection is checked, so both indices
    /// must be valid.
    /// </summary>
    public static void Swap(this DBObjectCollection dbs, int i, int j)
    {
        if (dbs is null || dbs.Count == 0) return;
        var dtone = dbs[i];
        var dtwo = dbs[j];
        dbs[i] = dtwo;
        dbs[j] = dtone;
    }
    #region Clone 
    /// <summary>
    /// Clones the object behind the id through Clone&lt;DBObject&gt;; Mirror uses this for its
    /// copies.
    /// </summary>
    public static DBObject Clone(this ObjectId id)
    {
        return id.Clone<DBObject>();
    }

    /// <summary>
    /// Clones every selected object through the ObjectIdCollection overload.
    /// </summary>
    public static DBObjectCollection Clone(this SelectionSet ss)
    {
        return new ObjectIdCollection(ss.GetObjectIds()).Clone();
    }

    /// <summary>
    /// Clones the object behind each id into a new collection, in id order. A null or empty id set
    /// gives an empty collection.
    /// </summary>
    public static DBObjectCollection Clone(this ObjectIdCollection ids)
    {
        DBObjectCollection fg = new ();
        if (ids is null || ids.Count == 0) return fg;
        ids.ForEach(o => fg.Add(o.Clone<DBObject>()));
        return fg;
    }

    /// <summary>
    /// Clones each id with Clone&lt;T&gt;, skips ids whose clone is null, and then applies the
    /// predicate to the clones.
    /// </summary>
    public static List<T> Clone<T>(this List<ObjectId> ids, Func<T, bool> predicate = null) where T : DBObject
    {
        List<T> objs = new();
        if (ids is null || ids.Count == 0) return objs;
        ids.ForEach(o =>
        {
            var io = o.Clone<T>();
            if (io is null) return;
            objs.AddInter(io);
        });
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }

    /// <summary>
    /// Opens each id for read in tr, skips objects that are not T, clones the rest with
    /// DBObject.Clone and filters the clones. A null or disposed tr gives an empty list. The clones
    /// are separate objects from the ones opened in tr.
    /// </summary>
    public static List<T> Clone<T>(this List<ObjectId> ids, Transaction tr, Func<T, bool> predicate = null) where T : DBObject
    {
        List<T> objs = new();
        if (ids is null || ids.Count == 0 || tr is null || tr.IsDisposed) return objs;
        ids.ForEach(o =>
        {
            if (tr.GetObject(o, OpenMode.ForRead) is not T tn) return;
            var io = tn.Clone() as T;
            if (io is null) return;
            objs.AddInter(io);
        });
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }

    /// <summary>
    /// ObjectIdCollection form of the Clone&lt;T&gt; overload that takes no transaction.
    /// </summary>
    public static List<T> Clone<T>(this ObjectIdCollection ids, Func<T, bool> predicate = null) where T : DBObject
    {
        List<T> objs = new();
        if (ids is null || ids.Count == 0) return objs;
        ids.ForEach(o =>
        {
            var io = o.Clone<T>();
            if (io is null) return;
            objs.AddInter(io);
        });
        return predicate is null ? objs : objs.Where(predicate).ToList();
    }
    #endregion
}
