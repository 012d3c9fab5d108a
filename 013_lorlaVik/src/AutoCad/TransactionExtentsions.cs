/*
 * Opens the current space's block table record through a given transaction, defaulting to the
 * working database.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace lorlaVik.AutoCad
{
    public static class TransactionExtentsions
    {
        public static BlockTableRecord GetBlockTableRecord(this Transaction tr, OpenMode om = OpenMode.ForWrite, Database db = null)
        {
            if (db == null)
                db = HostApplicationServices.WorkingDatabase;
            // The as cast yields null instead of throwing when the object is not a block table
            // record.
            return tr.GetObject(db.CurrentSpaceId, om) as BlockTableRecord;
        }
    }
}
