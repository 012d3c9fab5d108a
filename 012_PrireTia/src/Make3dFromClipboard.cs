/*
 * Builds solids by sweeping a profile along an ItemSegment's path, which is the given curve or
 * else a line between the segment's start and end. SweptStandard sweeps the first region from an
 * exploded block in Defs.DWG, SweptByCircle a circle; both scale the profile from the segment's
 * Dimension and copy its curve's color.
 */
#region Namespaces
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
#endregion

namespace PrireTia
{
    internal static class Make3dFromClipboard
    {
        public static Solid3d SweptStandard(this ItemSegment pp, Curve cv = null, string blockname = "MIVELIA.BRT.BxH")
        {
            var ds = Defs.DWG;
            Solid3d so = null;
            var c = cv ?? new Line(pp.Start(), pp.End());
            // Paths shorter than 10 return null before the library drawing is opened.
            if (c.Length() < 10) return so;
            
            using var b = Tbls.InitialBlockFromFile(blockname, ds);
            if (b == null) return so;
            // Half the Dimension with a floor of 5: a Dimension of 20 gives 10, one of 6 gives 5.
            var sc = Math.Max(5, 0.5 * pp.Dimension.ToDouble());
            EDs.Princ($"sc={sc} cv={cv}");
            b.ScaleFactors = new Scale3d(sc);
            var sp = c.StartPoint;
            // Setting the normal to the path's start tangent puts the profile square to the path,
            // as the sweep needs.
            b.Normal = c.GetFirstDerivative(sp).GetNormal();
            b.Position = sp;
            using var r = b.Explode<Region>().FirstOrDefault();
            so = new Solid3d();
            so.CreateSweptSolid(r, c, new SweepOptions());
            // Only explicit colors 1 to 255 are copied; 0 and 256 leave the solid's default.
            if (so != null && pp.Curve.ColorIndex > 0 && pp.Curve.ColorIndex < 256) so.ColorIndex = pp.Curve.ColorIndex;
            return so;
        }
        public static Solid3d SweptByCircle(this ItemSegment pp, Curve cv = null)
        {
            var c = cv ?? new Line(pp.Start(), pp.End());

            var sc = Math.Max(5, 0.5 * pp.Dimension.ToDouble());
            EDs.Princ($"sc={sc} cv={cv}");
            var sp = c.StartPoint;
            var fr = c.GetFirstDerivative(sp);
            var b = new Circle(sp, fr.GetNormal(), sc);
            try
            {
                var so = new Solid3d();
                so.CreateSweptSolid(b, c, new SweepOptions());
                if (so != null && pp.Curve.ColorIndex > 0 && pp.Curve.ColorIndex < 256) so.ColorIndex = pp.Curve.ColorIndex;
                return so;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception )
            {
                // After a failed sweep the profile and path are passed to ToDatabase and null is
                // returned.
                b.ToDatabase();
                c.ToDatabase();
            }

            return null;
        }
    }
}
