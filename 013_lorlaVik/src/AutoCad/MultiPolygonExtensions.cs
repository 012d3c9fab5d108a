/*
 * Wraps NetTopologySuite buffering and type conversion so callers can treat polygonal results
 * uniformly as MultiPolygon. GetOffset buffers a MultiPolygon and normalises the result, wrapping
 * a lone Polygon with the Polygon overload of ToMultiPolygon's pattern.
 */
using NetTopologySuite.Geometries;
using NetTopologySuite.Operation.Buffer;

using System;
using System.Collections.Generic;

namespace lorlaVik.AutoCad
{
    public static class MultiPolygonExtensions
    {
        public static MultiPolygon GetOffset(this MultiPolygon pol, double offset)
        {
            // An offset within 0.00001 of zero, as judged by Eq, skips buffering and returns a
            // copy.
            if (offset.Eq(0, 0.00001)) return pol.Copy() as MultiPolygon;
            // Flat caps and mitred joins keep corners sharp; a positive offset grows the shape and
            // a negative one shrinks it.
            BufferParameters prm = new BufferParameters() { EndCapStyle = EndCapStyle.Flat, JoinStyle = JoinStyle.Mitre };
            Geometry g2 = BufferOp.Buffer(pol, offset, prm);
            if (g2 is MultiPolygon) { return g2 as MultiPolygon; }
            Polygon gg = g2 as Polygon;
            if (gg != null) return new MultiPolygon(new Polygon[] { gg });
            // Any other buffer result type throws.
            throw new Exception("Cannot Get Buffer here: geo.GetType()=" + g2.GetType());
        }

        public static MultiPolygon ToMultiPolygon(this Geometry mpl)
        {
            if (mpl is MultiPolygon mpl1) return mpl1;
            if (mpl is Polygon gg) return gg.ToMultiPolygon();
            // Geometries other than Polygon or MultiPolygon give null rather than an exception.
            return null;
        }

        public static MultiPolygon ToMultiPolygon(this Polygon mpl)=>new MultiPolygon(new Polygon[] { mpl });

        public static IEnumerable<Polygon> ToPolygons(this MultiPolygon mpl)
        {
            // Lazily yields only members that are Polygons.
            foreach (Geometry geom in mpl)
            {
                Polygon pol = geom as Polygon;
                if (pol != null) yield return pol;
            }
        }

    }

}
