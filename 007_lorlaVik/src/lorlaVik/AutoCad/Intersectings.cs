/*
 * Computes intersection points between AutoCAD entities and returns them as a Point3dCollection.
 * Every overload calls Entity.IntersectWith with zero graphics-system markers and appends into a
 * single collection, so hits against several operands pile up in the order the operands are
 * visited. The Curve overloads then merge points closer than tol and keep the first of each
 * cluster. The Entity overloads return the raw points, duplicates included.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

public static class Intersectings
{
   /// <summary> 교차점 구하기 </summary>
   public static Point3dCollection IntersectWith(this Entity e, Entity other, Intersect its)
   {
      Point3dCollection pts = [];
      // The its mode decides whether either operand is treated as extended; the hits are appended
      // to pts.
      e.IntersectWith(other, its, pts, IntPtr.Zero, IntPtr.Zero);
      return pts;
   }
   /// <summary> 교차점 구하기 </summary>
   public static Point3dCollection IntersectWith(this Curve e, Curve other, double tol = 0.0001)
   {
      Point3dCollection pts = [];
      e.IntersectWith(other, Intersect.OnBothOperands, pts, IntPtr.Zero, IntPtr.Zero);
      // A tol of zero or less skips merging and returns every raw point, duplicates included.
      if (tol <= 0) return pts;

      Point3dCollection pts2 = [];
      // A raw point is kept only if no point already kept lies within tol. For example, with tol
      // 0.0001 the hits (0,0,0), (0.00005,0,0) and (1,0,0) keep (0,0,0) and (1,0,0). The scan is
      // quadratic in the number of points.
      foreach (Point3d k in pts)
      {
         bool found = false;
         foreach (Point3d jk in pts2)
            if (jk.DistanceTo(k) < tol) { found = true; break; }
         if (!found) pts2.Add(k);
      }

      return pts2;
   }

   /// <summary> 여러개의 객체와 교차점 </summary>
   public static Point3dCollection IntersectWith(this Curve e, IEnumerable<Curve> dbs, double tol = 0.0001)
   {
      Point3dCollection pts = [];
      foreach (var yv in dbs)
      {
         // Coplanar curves are intersected as they are; otherwise ExtendThis extends this curve so
         // that a hit can still be found.
         Intersect j = (e.IsOnSamePlane(yv)) ? Intersect.OnBothOperands : Intersect.ExtendThis;
         e.IntersectWith(yv, j, pts, IntPtr.Zero, IntPtr.Zero);
      }
      if (tol <= 0) return pts;

      Point3dCollection pts2 = [];
      foreach (Point3d k in pts)
      {
         bool found = false;
         foreach (Point3d jk in pts2)
            if (jk.DistanceTo(k) < tol) { found = true; break; }
         if (!found) pts2.Add(k);
      }

      return pts2;
   }

   /// <summary> 여러개의 객체와 교차점 </summary>
   public static Point3dCollection IntersectWith(this Curve e, DBObjectCollection dbs, double tol = 0.01d)
   {
      Point3dCollection pts = [];
      foreach (var yv in dbs)
      {
         // Every element must be a Curve, or the cast throws InvalidCastException. The default tol
         // of 0.01 here is coarser than in the IEnumerable overload.
         Intersect j = (e.IsOnSamePlane((Curve)yv)) ? Intersect.OnBothOperands : Intersect.ExtendThis;
         e.IntersectWith((Entity)yv, j, pts, IntPtr.Zero, IntPtr.Zero);
      }
      if (tol <= 0) return pts;

      Point3dCollection pts2 = [];
      foreach (Point3d k in pts)
      {
         bool found = false;
         foreach (Point3d jk in pts2)
            if (jk.DistanceTo(k) < tol) { found = true; break; }
         if (!found) pts2.Add(k);
      }

      return pts2;
   }

   /// <summary> 여러개의 객체와 교차점 </summary>
   public static Point3dCollection IntersectWith(this Entity e, DBObjectCollection dbs, Intersect its)
   {
      Point3dCollection pts = [];
      foreach (DBObject o in dbs)
         if (o is Entity other) e.IntersectWith(other, its, pts, IntPtr.Zero, IntPtr.Zero);
      return pts;
   }


   /// <summary> 여러개의 객체와 교차점 </summary>
   public static Point3dCollection IntersectWith(this Entity e, List<Entity> dbs, Intersect its)
   {
      Point3dCollection pts = [];
      foreach (Entity other in dbs)
         e.IntersectWith(other, its, pts, IntPtr.Zero, IntPtr.Zero);
      return pts;
   }

   /// <summary> 여러개의 객체와 교차점 </summary>
   public static Point3dCollection IntersectWith(this Entity e, List<Curve> dbs, Intersect its)
   {
      Point3dCollection pts = [];
      foreach (Curve other in dbs)
         e.IntersectWith(other, its, pts, IntPtr.Zero, IntPtr.Zero);
      return pts;
   }
}
