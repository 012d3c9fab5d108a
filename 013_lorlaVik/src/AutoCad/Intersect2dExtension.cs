/*
 * Finds 2D intersections of lines and segments between AutoCAD points, using only X and Y. Points
 * are converted to Vector, LineSegementsIntersect solves the crossing with cross products, and the
 * result comes back as a Point3d with Z=0. The CrossP overloads and Cross wrap that solver.
 * Project2d builds a long perpendicular through a point and intersects it with the extended line
 * p1p2 to get the foot point, and Dist2d measures the distance to that foot.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad {
	public static class Intersect2dExtension {

		public static bool Dist2d(this Point3d pt,Point3d p1,Point3d p2, out double outval) {
			//ptを通るp1p2に垂直な直線と直線p1p2の交点(p1p2の延長線上も含む)を求める
			var flag = pt.Project2d(p1,p2, out Point3d outpt);

			// A failed projection also gives 0, so callers must check the returned flag rather
			// than the distance.
			if(flag) outval  = outpt.Dist2d(pt);
			else     outval = 0;
			return flag;
			}

		public static bool Project2d(this Point3d pt,Point3d p1,Point3d p2, out Point3d outpt) {
			//ptを通るp1p2に垂直な直線と直線p1p2の交点(p1p2の延長線上も含む)を求める

			var a = 5 * Math.Max(pt.DistanceTo(p1), pt.DistanceTo(p2));//交点の座標をCrossPで求める必要があるので十分長く伸ばす

			// The two ends sit a distance a on either side of pt. For example, if pt is 3 and 4
			// away from p1 and p2, then a=20 and the segment is 40 long.
			var ptt = pt.Polar(p1.GetAngleTo(p2) + Math.PI/2,a);
			var ptt2 = pt.Polar(p1.GetAngleTo(p2) - Math.PI/2, a);
			// Uses Intersect.ExtendArgument, so line p1p2 is extended and the foot point may lie
			// beyond either end of p1p2.
			var flag = ptt.CrossP(ptt2,p1,p2,out outpt, Intersect.ExtendArgument);//p1p2の交点の座標を求める
			//CrossPの引数は3次元の座標だが、全てZ=0にして渡すので2次元で座標を求めて返される。
			return flag;
			}

		public static Point3d Cross(this Point3d p, Point3d p2, Point3d q, Point3d q2, Intersect tp = Intersect.OnBothOperands) {
			//引数の線の交点を返す。

			p.CrossP(p2, q, q2, out Point3d r, tp);//交点の座標を求める

			//CrossPの引数は3次元の座標だが、全てZ=0にして渡すので2次元で座標を求めて返される。
			return r;
			}

		/// <summary>
		/// Only the yes/no result is returned, and the intersection point is discarded.
		/// </summary>
		public static bool CrossP(this Point3d p,Point3d p2,Point3d q,Point3d q2, Intersect tp = Intersect.OnBothOperands,bool considerCollinearOverlapAsIntersect = false) {
			//引数の線が交差するかを返す
			//CrossPの引数は3次元の座標だが、全てZ=0にして渡すので2次元で座標を求めて返される。
			return p.CrossP(p2,q,q2, out Point3d r, tp, considerCollinearOverlapAsIntersect);//交点の座標を求める
			}

		public static bool CrossP(this Point3d p, Point3d p2, Point3d q, Point3d q2, out Point3d intersection, Intersect tp = Intersect.OnBothOperands, bool considerCollinearOverlapAsIntersect = false) {
			//引数の線の交点を返す
			var flag = LineSegementsIntersect(p.ToVector(), p2.ToVector(), q.ToVector(), q2.ToVector(), out Vector rr, tp, considerCollinearOverlapAsIntersect);//交点の座標を求める

			//CrossPの引数は3次元の座標だが、全てZ=0にして渡すので2次元で座標を求めて返される。
			intersection = rr.ToPoint3d();
			return flag;
			}

		/// <summary>
		/// Stops at the first crossing pair. It uses the default OnBothOperands mode and no
		/// collinear overlap, so only true segment crossings count.
		/// </summary>
		static bool IntersVector(List<VectorLine> lsA,List<VectorLine> lsB) {
			//どこかで交点が存在したらtrueを返す　総当たりなので線が多いと処理時間がすごくかかる！！
			foreach(var a in lsA) {
				foreach(var b in lsB) {
					var v = new Vector();
					if(LineSegementsIntersect(a.Start,a.End,b.Start,b.End,out v)) {
						return true;
						}
					}
				}
			return false;
			}

		public static Vector ToVector(this Point3d p) {
			return new Vector(p.X, p.Y);
			}
		public static Point3d ToPoint3d(this Vector p) {
			return new Point3d(p.X,p.Y,0);
			}

		static bool LineSegementsIntersect(Vector p,Vector p2,Vector q, Vector q2,out Vector intersection, Intersect tp = Intersect.OnBothOperands, bool considerCollinearOverlapAsIntersect = false) {
			// 線分Jと線分KがIntersectしているか判定し、Intersectしているときはその交点のIntersectionを返す。
			intersection = new Vector();

			//拡大・縮小率を求める p1p2で外積をとる
			var r = p2 - p;
			var s = q2 - q;

			var d = r.Cross(s);
			var u_d = (q - p).Cross(r);

			// In the collinear case, a true result leaves intersection at new Vector(), not at an
			// actual overlap point.
			if(d.IsZero() && u_d.IsZero()) {
				// 2線は同一直線上
				// (q - p) * r == 0 : 線分pp2と線分qq2は同一直線状にある
				// (q - p) * r < 0 : 線分qq2は線分pp2の手前にある
				// (q - p) * r > |r|^2 : 線分qq2は線分pp2の先にある
				// 線分pp2と線分qq2が同一直線状にあるときは、線分pp2の媒介変数表示 p + tr (0 <= t <= 1)
				// において、qとq2が取り得るtの値が、線分pp2上にあるかどうかを調べればよい
				// つまり、0 <= (q - p) * r && (q - p) * r <= r * r または 0 <= (p - q) * s && (p - q) * s <= s * s
				// のとき再近点が存在する
				if(considerCollinearOverlapAsIntersect)
					if((0 <= (q - p) * r && (q - p) * r <= r * r) || (0 <= (p - q) * s && (p - q) * s <= s * s))
						return true;
				return false;
				}

			if(d.IsZero() && !u_d.IsZero()) {
				// 2線は平行線である
				return false;
				}

			// tとuの値を調べて、線分が交差しているかどうかを検証する
			var t = (q - p).Cross(s) / d;
			var u = (q - p).Cross(r) / d;

			var isInter = true;
			// ExtendThis bounds only u, the q segment. The final branch bounds only t, the p
			// segment, and leaves q's line unbounded.
			if(tp == Intersect.OnBothOperands)
				isInter = 0 <= t && t <= 1 && 0 <= u && u <= 1;
			else if(tp == Intersect.ExtendBoth)
				isInter = true;
			else if(tp == Intersect.ExtendThis)
				isInter = 0 <= u && u <= 1;
			else//extendarg
				isInter = 0 <= t && t <= 1;

			if(!d.IsZero() & isInter) {
				intersection = p + t * r;
				return true;
				}
			else
				return false;
			}
		}
	}
