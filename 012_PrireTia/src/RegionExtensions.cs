using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik.AutoCad;

namespace PrireTia
{
    /// <summary>
    /// The outlines of a region as polylines (ItemSegment reads hatches and regions through them).
    /// </summary>
    internal static class RegionExtensions
    {
        /// <summary>
        /// The region's loops, each joined from its exploded edges into one polyline.
        /// </summary>
        public static List<Polyline> ToPolyline(this Region rg)
        {
            var parts = new DBObjectCollection();
            rg.Explode(parts);
            return parts.TryCombine().Cast<DBObject>().OfType<Polyline>().ToList();
        }

        /// <summary>
        /// The largest loop of the region, or null.
        /// </summary>
        public static Polyline ToPolylineSingle(this Region rg) => rg.ToPolyline().OrderBy(x => -x.Area).FirstOrDefault();
    }
}
