using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// The bounds of what a block reference shows: its parts exploded down through nested blocks,
    /// leaving out invisible parts, attribute definitions and parts on the layers named in
    /// hiddenLayers (such as the frozen layers).
    /// </summary>
    public static class RealBoundsExts
    {
        public static Extents3d RealBounds(this BlockReference br, ref List<string> hiddenLayers)
        {
            var e = new Extents3d();
            bool any = false;
            if (br == null) return e;
            var hidden = hiddenLayers ?? new List<string>();
            foreach (var part in br.Explode<Entity>(x => x.Visible && !(x is AttributeDefinition) && !hidden.Any(l => l.Eq(x.Layer))))
            {
                if (part is BlockReference inner) { var ie = inner.RealBounds(ref hiddenLayers); if (ie.MinPoint.X <= ie.MaxPoint.X) { if (any) e.AddExtents(ie); else e = ie; any = true; } }
                else if (part.Bounds.HasValue) { if (any) e.AddExtents(part.Bounds.Value); else e = part.Bounds.Value; any = true; }
            }
            return e;
        }
    }
}
