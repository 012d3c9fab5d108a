/*
 * Attaches a polygon clip boundary to a block reference by writing a spatial filter into its
 * extension dictionary under ACAD_FILTER/SPATIAL, replacing any earlier one. Boundary points come
 * from sampling a curve or from a supplied point list. Both are moved into the block's own
 * coordinate system with the inverse block transform and flattened to 2D before the filter
 * definition is built. One overload works inside a caller's transaction, and the others open and
 * commit their own on the active document's database.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.DatabaseServices.Filters;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static class XClips
    {
        /// <summary>
        /// If the reference has no extension dictionary yet, br must already be open for write,
        /// because creating the dictionary modifies it.
        /// </summary>
        public static void CreateXclip(this BlockReference br, Transaction tr, Curve pl)
        {
            // The curve is turned into a point list by Curves.DividePts. The numeric arguments are
            // passed as they stand.
            var poly = Curves.DividePts(pl, 0.1, 10);
            //Convert their positions from WCS to OCS 
            for (int i = 0; i < poly.Count; i++)
                poly[i] = poly[i].TransformBy(br.BlockTransform.Inverse());

            // The filter definition takes 2D points in the block's coordinate system, so Z is
            // dropped after the transform.
            Point2dCollection points2d = poly.To2d();

            // Create a SpatialFilterDefinition 
            SpatialFilterDefinition filterDef = new SpatialFilterDefinition(points2d, Vector3d.ZAxis, 0, 0, 0, true);

            // Create a SpatialFilter 
            SpatialFilter filter = new SpatialFilter();
            // The definition uses the Z axis as normal, zero elevation and zero front and back
            // clip distances, and it is enabled.
            filter.Definition = filterDef;

            if (br.ExtensionDictionary == ObjectId.Null) br.CreateExtensionDictionary();
            var extDict = tr.GetObject(br.ExtensionDictionary, OpenMode.ForWrite, false, true) as DBDictionary;

            // Check if the xclip already exists, if so replace it with the new clip 
            if (extDict.Contains("ACAD_FILTER"))
            {
                // An existing SPATIAL entry is removed so the new filter takes its key.
                var filterDict = tr.GetObject(extDict.GetAt("ACAD_FILTER"), OpenMode.ForWrite, false, true) as DBDictionary;
                if (filterDict.Contains("SPATIAL")) filterDict.Remove("SPATIAL");
                filterDict.SetAt("SPATIAL", filter);
            }
            else
            {
                // A new ACAD_FILTER dictionary is owned by the extension dictionary and must be
                // added to the transaction so it gets saved.
                var filterDict = new DBDictionary();
                extDict.SetAt("ACAD_FILTER", filterDict);
                tr.AddNewlyCreatedDBObject(filterDict, true);
                filterDict.SetAt("SPATIAL", filter);
            }
            // The filter is registered with the transaction only after SetAt has given it an
            // owner.
            tr.AddNewlyCreatedDBObject(filter, true);
            return;
        }
        /// <summary>
        /// Wraps the transaction overload in its own committed transaction.
        /// </summary>
        public static void CreateXclip(this BlockReference br, Curve pl)
        {
            var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                br.CreateXclip(tr, pl);
                tr.Commit();
            }
        }
        /// <summary>
        /// Clips the referenced block with the given WCS points. The points in pts0 are overwritten
        /// in place with their block-space values, so the caller's collection changes.
        /// </summary>
        public static void CreateXclip(this ObjectId id, Point3dCollection pts0)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                var br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                //Convert their positions from WCS to OCS 
                for (int i = 0; i < pts0.Count; i++)
                    pts0[i] = pts0[i].TransformBy(br.BlockTransform.Inverse());

                Point2dCollection vertices = pts0.To2dCollection();

                // Create a SpatialFilterDefinition 
                SpatialFilterDefinition filterDef = new SpatialFilterDefinition(vertices, Vector3d.ZAxis, 0, 0, 0, true);

                // Create a SpatialFilter 
                SpatialFilter filter = new SpatialFilter();
                filter.Definition = filterDef;

                // The reference was opened for read, so it is upgraded just long enough to create
                // the extension dictionary.
                if (br.ExtensionDictionary == ObjectId.Null)
                {
                    br.UpgradeOpen();
                    br.CreateExtensionDictionary();
                    br.DowngradeOpen();
                }
                var extDict = (DBDictionary)tr.GetObject(br.ExtensionDictionary, OpenMode.ForWrite, false, true);


                // Check if the xclip already exists, if so replace it with the new clip 
                if (extDict.Contains("ACAD_FILTER"))
                {
                    var filterDict = (DBDictionary)tr.GetObject(extDict.GetAt("ACAD_FILTER"), OpenMode.ForWrite, false, true);
                    if (filterDict.Contains("SPATIAL"))
                        filterDict.Remove("SPATIAL");

                    var FilterID = filterDict.SetAt("SPATIAL", filter);

                }
                else
                {
                    var filterDict = new DBDictionary();
                    extDict.SetAt("ACAD_FILTER", filterDict);
                    tr.AddNewlyCreatedDBObject(filterDict, true);

                    var FilterID = filterDict.SetAt("SPATIAL", filter);
                }
                tr.AddNewlyCreatedDBObject(filter, true);
                tr.Commit();
            }
        }
    }
}
