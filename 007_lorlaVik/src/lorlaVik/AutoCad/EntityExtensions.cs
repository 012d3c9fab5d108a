/*
 * Entity-level helpers for base point, copying, layer, linetype, colour, text style, breaking
 * entities into simpler pieces, and appending to the drawing. The DuplicateBy overloads clone
 * entities and pass them to the Matrix3d DuplicateBy helpers, and Explode<T> filters the result of
 * the Explode that switches on type. ToDatabase appends to the current space under a document
 * lock, inside the caller's transaction or one it starts itself.
 */
using static Autodesk.AutoCAD.DatabaseServices.BlockTableRecord;
namespace lorlaVik.AutoCad
{
    public static class EntityExtensions
    {

        /// <summary>
        /// Text, MText, polylines, points and lines use the first point from GetCoordinates. Any
        /// other type reads a Position property and falls back to the origin when that gives no
        /// Point3d.
        /// </summary>
        public static Point3d BasePoint(this Entity ent)
        {
            Point3d insertionPoint;
            switch (ent)
            {
                case DBText dBText:
                case MText mText:
                case Polyline poly:
                case DBPoint point:
                case Line line:
                    return ent.GetCoordinates().FirstOrDefault();

                default:
                    ent.GetPropertyValue("Position", out var value);
                    insertionPoint = (value is Point3d) ?
                            (Point3d)value : Point3d.Origin;
                    break;
            }
            return insertionPoint;
        }

        /// <summary>
        /// Transforms e in place before appending it, so the caller's object keeps the new
        /// geometry.
        /// </summary>
        public static ObjectId ToDatabase(this Entity e, Matrix3d m3d)
        {
            e.TransformBy(m3d);
            return ToDatabase((DBObject)e);
        }

        /// <summary>
        /// This overload and the next three clone e first, so the source entity stays unchanged.
        /// </summary>
        public static DBObjectCollection DuplicateBy(this Entity e, Point3d p1, Point3d p2, Point3d p3, Point3d p4)
            => new Matrix3d().DuplicateBy(p1, p2, p3, p4).DuplicateBy(e.Clone() as Entity);
        
        public static DBObjectCollection DuplicateBy2x(this Entity e, Point3d p1, Point3d p2)
            => new Matrix3d().DuplicateBy(p1, p2).DuplicateBy(e.Clone() as Entity);

        public static DBObjectCollection DuplicateBy(this Entity e, Matrix3d flipx, Matrix3d flipy)
            => flipx.DuplicateBy(flipy).DuplicateBy(e.Clone() as Entity);

        public static DBObjectCollection DuplicateBy(this Entity e, Matrix3d flipx)
            => flipx.DuplicateBy().DuplicateBy(e.Clone() as Entity);

        /// <summary>
        /// Unlike the four overloads above, this one passes e itself without cloning it.
        /// </summary>
        public static DBObjectCollection DuplicateBy(this Entity e, Point3d p1, Point3d p2)
            => new Matrix3d().DuplicateBy(p1, p2).DuplicateBy(e);

        /// <summary>
        /// Clones the whole collection first, then duplicates each entity clone by p1 and p2 and
        /// merges the results through the Add overload that checks Contains.
        /// </summary>
        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Point3d p1, Point3d p2)
        {
            DBObjectCollection fg = new();
            var copy = ds.Clone();
            copy.ToList<Entity>().ForEach(o => fg.Add(o.DuplicateBy(p1, p2)));
            return fg;
        }

        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Matrix3d flipx)
        {
            DBObjectCollection fg = new();
            var copy = ds.Clone();
            copy.ToList<Entity>().ForEach(o => fg.Add(flipx.DuplicateBy().DuplicateBy(o)));
            return fg;
        }

        public static DBObjectCollection DuplicateBy(this DBObjectCollection ds, Matrix3d flipx, Matrix3d flipy)
        {
            DBObjectCollection fg = new();
            var copy = ds.Clone();
            copy.ToList<Entity>().ForEach(o => fg.Add(flipx.DuplicateBy(flipy).DuplicateBy(o)));
            return fg;
        }

        /// <summary>
        /// Passes each element itself, not a clone, and casts every result to T, so a result of any
        /// other type makes the cast throw.
        /// </summary>
        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Point3d p1, Point3d p2) where T : Entity
        {
            List<T> fg = new();
            ds.ToList().ForEach(o => o.DuplicateBy(p1, p2).ForEach(o => fg.Add((T)o)));
            return fg;
        }

        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Matrix3d flipx) where T : Entity
        {
            List<T> fg = new();
            ds.ToList().ForEach(o => flipx.DuplicateBy().DuplicateBy(o)
                                               .ForEach(o => fg.Add((T)o)));
            return fg;
        }

        /// <summary>
        /// Unlike the other two generic overloads, this one clones the sequence first.
        /// </summary>
        public static List<T> DuplicateBy<T>(this IEnumerable<T> ds, Matrix3d flipx, Matrix3d flipy) where T : Entity
        {
            List<T> fg = new();
            var copy = ds.ToList().Clone();
            copy.ToList().ForEach(o => flipx.DuplicateBy(flipy).DuplicateBy(o)
                                               .ForEach(o => fg.Add((T)o)));
            return fg;
        }

        /// <summary>
        /// Midpoint of the XY extents with Z set to 0: extents (2,4)-(6,10) give (4,7,0).
        /// </summary>
        public static Point3d GeometryCenter(this Entity e)
        {
            var ext = e.GeometricExtents;
            var xeni = ext.MaxPoint.X - ext.MinPoint.X;
            var yeni = ext.MaxPoint.Y - ext.MinPoint.Y;
            return new Point3d(ext.MaxPoint.X - xeni * 0.5, ext.MaxPoint.Y - yeni * 0.5, 0);
        }

        /// <summary>
        /// ByLayer and ByBlock are both resolved through the entity's layer with LayerDataLinetype;
        /// any other linetype name is returned as it is set.
        /// </summary>
        public static string RealLineType(this Entity e)
        {
            string v = e.Linetype;
            return v.EqualsTo("ByLayer") || v.EqualsTo("ByBlock") ?
                    e.Layer.LayerDataLinetype(e.Database) : v;
        }

        /// <summary>
        /// Colour index 256 means ByLayer, so the layer's colour index is returned in that case.
        /// Other values, including 0 for ByBlock, are returned unchanged.
        /// </summary>
        public static int RealColorIndex(this Entity e)
        {
            int v = e.ColorIndex;
            if (v != 256) return v;
            if (v == 256)
            {
                LayerTableRecord lay = GetLayerDefinition(e.Layer);
                v = lay.Color.ColorIndex;
            }
            return v;
        }

        public static void SetLayer(this Entity e, string kpath, string kname, string def = "0")
        {
            MDIs.LayerHandler(kpath, kname, def);
            e.SetLayer(kname, ED().GetCurrentDatabase());
        }

        public static void SetTextStyle(this Entity e, string def = "Standard")
        {
            if (e is MText mt)
                mt.TextStyleName = mt.TextStyle != default(ObjectId) ? mt.TextStyle.GetLayerText() : def;
            else if (e is DBText dt)
                dt.TextStyleId = dt.TextStyleName.IdOfTextstyle();
        }

        /// <summary>
        /// Moves e to layer def in db, or in the current database when db is null, going through
        /// BEXT.AddLayerToDb when the table lacks that name. Nothing happens when the entity's
        /// layer name already equals def or the database has no layer table id. The entity must be
        /// open for write.
        /// </summary>
        public static void SetLayer(this Entity e, string def = "0", Database db = null)
        {
            db ??= ED().GetCurrentDatabase();
            var currentLayer = e.Layer;
            if (currentLayer != def)
            {
                if (db.LayerTableId != ObjectId.Null)
                {
                    var layertable = (LayerTable)db.LayerTableId.GetDBObject();
                    ObjectId layerToUse;
                    if (layertable.Has(def))
                        layerToUse = layertable[def];
                    else
                        layerToUse = BEXT.AddLayerToDb(def);
                    e.LayerId = layerToUse;
                }
            }
        }

        /// <summary>
        /// Only a linetype set on the entity itself is replaced; ByLayer or BYBLOCK is left as it
        /// is. A name missing from the table goes through BEXT.AddLinetypeToDb, and the string it
        /// returns is used.
        /// </summary>
        public static void SetLinetype(this Entity e, string def)
        {
            var db = e.Database;
            if (db.LinetypeTableId == ObjectId.Null) return;
            var ltt = (LinetypeTable)db.LinetypeTableId.GetDBObject();
            var ln = e.Linetype;
            if (!ln.EqualsTo("ByLayer") && !ln.EqualsTo("BYBLOCK"))
            {
                if (ltt.Has(def)) ln = def;
                else ln = BEXT.AddLinetypeToDb(def);
                e.Linetype = ln;
            }
        }

        /// <summary>
        /// Breaks e into simpler pieces depending on its type. Ellipses become one polyline;
        /// circles, dimensions and texts go to their own converters; splines are turned into
        /// polylines and then exploded. Anything not matched falls back to the entity's native
        /// Explode into a new collection.
        /// </summary>
        public static DBObjectCollection Explode(this Entity e)
        {
            switch (e)
            {
                case Hatch hatch:
                    return hatch.Explode().ExplodeSpline();

                case BlockReference bref:
                    return bref.Explode().Explode();

                case Polyline poly:
                    return poly.Explode().ExplodeSpline();

                case Spline spl:
                    var ed = spl.ToPolyline();
                    return ed.Explode().ExplodeSpline();

                case Ellipse ell:
                    // The sweep is unwrapped across 2π before segments are counted. For example,
                    // start 5.0 and end 1.0 give an end of about 7.283 and a sweep of about 2.283,
                    // which is divided by MaxSegmentAngle and rounded up.
                    double maxAngle = ell.EndAngle;
                    if (maxAngle < ell.StartAngle)
                        maxAngle += 2 * Math.PI;
                    int numSegments = Convert.ToInt32(Math.Ceiling((maxAngle - ell.StartAngle) / Enhancements.MaxSegmentAngle));
                    return new DBObjectCollection() { ell.GetPolyline(numSegments, ell.StartAngle, maxAngle) };

                case Circle crcl:
                    return crcl.GetPolyline();

                case Dimension dim:
                    return dim.DimensionLines();

                case DBText dbt:
                    return dbt.ExplodeText();

                default:
                    DBObjectCollection dbs = new DBObjectCollection();
                    e.Explode(dbs);
                    return dbs;
            }
        }

        /// <summary>
        /// The list is built from the exploded collection before the using declaration disposes
        /// that collection.
        /// </summary>
        public static List<T> Explode<T>(this Entity e, Func<T, bool> predicate = null) where T : DBObject
        {
            using var dbs = e.Explode();
            return dbs.ToList(predicate);
        }

        /// <summary>
        /// Appends d to btr, which by default is the current space opened for write, and returns
        /// d's new ObjectId while holding a document lock. When no transaction is passed, it starts
        /// one, commits it, and disposes both the transaction and btr, including a btr the caller
        /// supplied. With the caller's transaction it only appends, and committing is left to the
        /// caller.
        /// </summary>
        public static ObjectId ToDatabase(this DBObject d,
            Transaction tr = null, BlockTableRecord btr = null)
        {
            var db = DB();
            var kz = db.CurrentSpaceId;
            var doc = DOC();
            if(doc is not null && doc.LockDocument()is DocumentLock dl && dl is not null)
            {
                var unlock = tr == null;
                if (unlock) tr = doc.TransactionManager.StartTransaction();                
                btr ??= (BlockTableRecord)kz.GetDBObject(tr, OpenMode.ForWrite);
                // When the current space cannot be opened, a warning box is shown, the transaction
                // this method started and the lock are released, and the null id is returned.
                if (btr is null)
                {
                    System.Windows.MessageBox.Show(
                        "Layout yükleme hatasi olabilir. " +
                        "Lütfen Model / Layout kontrolünü yapınız.",
                        "Uyarı");
                    if (unlock) tr.Dispose();
                    dl.Dispose();
                    return default(ObjectId);
                }
                if (!unlock) btr.AppendEntity(d, tr);
                else using (tr) using (btr)
                    {
                        btr.AppendEntity(d, tr);
                        tr.Commit();
                    }
                // Queues the new object for redraw before the lock is released.
                doc.TransactionManager.QueueForGraphicsFlush();
                dl.Dispose();
                return d.ObjectId;
            }
            else return default(ObjectId);

            }
    }
}
