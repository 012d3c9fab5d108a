/*
 * Builds Matrix3d transforms from points and vectors: mirrors about a line, and composites that
 * chain displacement, rotation about Z around a point, and scaling.
 */
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using System.Linq;
using static Autodesk.AutoCAD.Geometry.Vector3d;

namespace lorlaVik.AutoCad {
	public static class Matrix3dExtensions {
		public static Matrix3d GetMove(this Vector3d v3d) => Matrix3d.Displacement(v3d);
		public static Matrix3d GetMirror(this Point3d pt, Point3d pt2) => Matrix3d.Mirroring(new Line3d(pt, pt2));
		/// <summary>
		/// The second point lies 1e10 units from pt at angle a, so the mirror line runs through pt
		/// in that direction.
		/// </summary>
		public static Matrix3d GetMirror(this Point3d pt, double a = 0) => pt.GetMirror(pt.Polar(a, 1e10));
		/// <summary>
		/// PostMultiplyBy gives rotation × displacement, so a point is first moved by pt's vector
		/// and then rotated about pt.
		/// </summary>
		public static Matrix3d GetMoveRotate(this Point3d pt, double a) => Matrix3d.Rotation(a, ZAxis, pt).PostMultiplyBy(Matrix3d.Displacement(pt.GetAsVector()));
		public static Matrix3d GetMoveRotateScale(this Point3d pt, double a, double sc) {
			var mx = Matrix3d.Scaling(sc, pt);
			// Scaling about pt is applied last, after the displacement and the rotation.
			return mx.PostMultiplyBy(Matrix3d.Rotation(a, ZAxis, pt).PostMultiplyBy(Matrix3d.Displacement(pt.GetAsVector())));
		}
		public static Matrix3d GetMoveRotate(this Point3d from, Point3d pt, double a) => Matrix3d.Rotation(a, ZAxis, pt).PostMultiplyBy(Matrix3d.Displacement(from.GetVectorTo(pt)));
	}
}
