/*
 * Computes the combined bounding box of a set of drawing objects, opening each id read-only
 * through the caller's transaction. Both overloads do the same work; only the argument order
 * differs, so either the transaction or the id collection can be the extended object.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;


namespace lorlaVik
{
    public static class TransactionExtensions
    {
        public static Extents3d GetExtents(this Transaction tr, ObjectIdCollection ids)
        {
            Autodesk.AutoCAD.DatabaseServices.Extents3d extents = new Extents3d();
            bool empty = true;
            foreach (ObjectId id in ids)
            {
                DBObject obj = tr.GetObject(id, OpenMode.ForRead);
                Entity entity = obj as Entity;
                if (entity != null && entity.Bounds != null)
                {
                    // The first entity with bounds seeds the box instead of being merged into the
                    // default one. Merging into the default would pull in the origin, so a single
                    // entity spanning (5,5,0)-(10,10,0) would wrongly grow to (0,0,0)-(10,10,0).
                    if (empty) { extents = (Extents3d)entity.Bounds; empty = false; }
                    else extents.AddExtents((Extents3d)entity.Bounds);
                }
            }
            // If no id resolves to an entity with bounds, the default-constructed extents come
            // back unchanged.
            return extents;
        }
        public static Extents3d GetExtents(this ObjectIdCollection ids, Transaction tr)
        {
            Extents3d extents = new Extents3d();
            bool empty = true;
            foreach (ObjectId id in ids)
            {
                DBObject obj = tr.GetObject(id, OpenMode.ForRead);
                Entity entity = obj as Entity;
                if (entity != null && entity.Bounds != null)
                {
                    if (empty) { extents = (Extents3d)entity.Bounds; empty = false; }
                    else extents.AddExtents((Extents3d)entity.Bounds);
                }
            }
            return extents;
        }
    }  
}
