/*
 * Converts 2D points: a sequence into a Point2dCollection, and a single point into a Point3d with
 * Z = 0.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace lorlaVik.AutoCad {
	public static class Point2dExtensions {
		public static Point2dCollection ToCollection(this IEnumerable<Point2d> pts) {
			return pts.Count() > 0 ? new Point2dCollection(pts.ToArray()) : new Point2dCollection();
		}
		public static Point3d To3d(this Point2d p) {
			return new Point3d(p.X, p.Y, 0.0);
		}
	}
}
