/*
 * Draws marker entities into the drawing: arrowheads, diagonal crosses, circles, bars and distance
 * labels, mostly sized from the VIEWSIZE system variable so they keep a similar on-screen size at
 * any zoom. Each method builds its entities, sets a colour and hands each to ToDatabase. The
 * arrowhead is a closed triangle polyline whose tip sits at the origin; it is scaled, turned
 * toward the p→pt direction and placed on the end point. The static rand is shared and gives
 * DrawLine its random colours.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using static System.Math;
using static Autodesk.AutoCAD.Geometry.Point3d;
using static Autodesk.AutoCAD.Geometry.Vector3d;
using static Autodesk.AutoCAD.Geometry.Matrix3d;

namespace lorlaVik.AutoCad {

	public static class MarkupInTest {
		public enum MarkupType {
			Cross,
			Circle
		}
		public static void MarkupBar(this Point3d p, Point3d pt, double left, double _right = 0, short color = 3) {
			// A _right that Eq treats as 0 at tolerance 0.1 makes the bar symmetric, so right
			// falls back to left.
			double right = _right.Eq(0, 0.1) ? left : _right;
			var pl = Curves.Rec(p, pt, left, right, true);
			pl.ColorIndex = color;
			pl.ToDatabase();
		}

		public static void MarkupLinear(this Point3d p, Point3d pt) {
			// Tip at (0,0), base at x = -2 spanning y = -0.5..0.5, so the template points along +X
			// and is 2 units long before scaling.
			var pl = Curves.FromVertexs(new Point2d(0, 0), new Point2d(-2, -0.5), new Point2d(-2, 0.5), new Point2d(0, 0));
			pl.Move(pt.GetAsVector());
			// Rotating about pt after moving the tip onto pt keeps the tip fixed and aims it along
			// p→pt.
			pl.Rotate(pt, p.GetAngleTo(pt));
			double dis = p.DistanceTo(pt);
			// Scale is min(2% of VIEWSIZE, 15% of the distance); with VIEWSIZE 100 and distance 10
			// that is min(2, 1.5) = 1.5, an arrow 3 units long.
			pl.Scale(pt, dis > 0 ? Min(Sysvar.Double("VIEWSIZE") * 0.02, 0.15 * dis) : (Sysvar.Double("VIEWSIZE") * 0.02));
			pl.ToDatabase();
			p.DrawLine(pt);
		}
		/// <summary>
		/// Next(1, 11) in DrawLine yields colour indices 1 to 10, since the upper bound is
		/// exclusive.
		/// </summary>
		public static Random rand = new Random();
		public static void MarkupOnDebug(this Point3d p, string str = "", MarkupType type = MarkupType.Cross) {//mark the point in current view.
			if (EDs.notdevelop) return;
			double vs = Sysvar.Double("VIEWSIZE");
			if (type == MarkupType.Cross) {
				// Each arm joins Origin.Polar at ±0.025·VIEWSIZE along 45° or 135°, so the cross
				// is built at the origin and then moved by p's vector.
				var line1 = new Line(Origin.Polar(PI / 4, vs * 0.025), Origin.Polar(PI / 4, -vs * 0.025));
				var line2 = new Line(Origin.Polar(3 * PI / 4, vs * 0.025), Origin.Polar(3 * PI / 4, -vs * 0.025));
				line1.Move(p.GetAsVector());
				line2.Move(p.GetAsVector());
				line1.ColorIndex = line2.ColorIndex = 30;
				line1.ToDatabase();
				line2.ToDatabase();
			} else if (type == MarkupType.Circle) {
				var c = new Circle(p, ZAxis, vs * 0.01);
				c.ColorIndex = 30;
				c.ToDatabase();
			}
			// Label height is half of 0.025·VIEWSIZE, which matches the cross's half-arm.
			if (str != "") {
				var text = new DBText();
				text.TextString = str;
				text.Position = p;
				text.Height = 0.5 * vs * 0.025;
				text.ColorIndex = 30;
				text.ToDatabase();
			}
		}

		public static void MarkupDimDistance(this Point3d p, Point3d pt) {
			// Points closer than 0.001 get no label or arrows.
			if (p.DistanceTo(pt) < 1e-3) return;
			using (var jltext = new DBText()) {
				jltext.TextString = p.DistanceTo(pt).ToString(1);
				jltext.Height = Sysvar.Double("VIEWSIZE") * 0.01;
				jltext.ColorIndex = 9;
				jltext.Position = p.MidPointTo(pt, 0.5);
				jltext.ToDatabase();
			}
			using (var resdim = Curves.FromVertexs(new Point2d(0, 0), new Point2d(-2, -0.5), new Point2d(-2, 0.5), new Point2d(0, 0))) {
				var resdim1 = resdim.Clone() as Polyline;
				// This clone is displaced, scaled about pt, then turned about pt so its tip points
				// along p→pt.
				resdim1.TransformBy(Displacement(pt.GetAsVector()));
				double dis = p.DistanceTo(pt);
				resdim1.Scale(pt, dis > 0 ? Min(Sysvar.Double("VIEWSIZE") * 0.02, 0.15 * dis) : (Sysvar.Double("VIEWSIZE") * 0.02));
				resdim1.Rotate(pt, p.GetAngleTo(pt));
				resdim1.ToDatabase();

				var resdim2 = resdim.Clone() as Polyline;
				resdim2.TransformBy(Displacement(p.GetAsVector()));
				resdim2.Rotate(p, PI);
				resdim2.ToDatabase();
				new Line(p, pt).ToDatabase();
			}
		}
		public static void MarkupDimRadius(this Point3d p, Point3d pt) {
			if (p.DistanceTo(pt) < 1e-3) return;
			using (var jltext = new DBText()) {
				jltext.TextString = p.DistanceTo(pt).ToString(1);
				jltext.Height = Sysvar.Double("VIEWSIZE") * 0.01;
				jltext.ColorIndex = 9;
				jltext.Position = p.MidPointTo(pt, 0.5);
				jltext.ToDatabase();
			}
			var resdim = Curves.FromVertexs(new Point2d(0, 0), new Point2d(-2, -0.5), new Point2d(-2, 0.5), new Point2d(0, 0));
			double dis = p.DistanceTo(pt);
			// Scaling and rotating about Origin before the displacement leaves the tip on pt, as
			// MarkupLinear does with its move-then-rotate order.
			resdim.Scale(Origin, dis > 0 ? Min(Sysvar.Double("VIEWSIZE") * 0.02, 0.15 * dis) : (Sysvar.Double("VIEWSIZE") * 0.02));
			resdim.Rotate(Origin, p.GetAngleTo(pt));
			resdim.TransformBy(Displacement(pt.GetAsVector()));
			resdim.ToDatabase();
			new Line(p, pt).ToDatabase();

		}
		public static void MarkupDimDistance(this List<Point3d> pts) {//mark distance between two points
			// Consecutive pairs are labelled, so n points give n - 1 labels and a list of fewer
			// than 2 draws nothing.
			if (pts.Count > 1) {
				for (int i = 0; i < pts.Count - 1; i++) {
					var pt = pts[i];
					var pt1 = pts[i + 1];
					MarkupDimDistance(pt, pt1);
				}
			}
		}
		public static void MarkupDistance(this Point3d pnear, Point3d p5) {
			var jltext = new DBText();
			jltext.TextString = pnear.DistanceTo(p5).ToString(1);
			// Height is 20% of the measured distance rather than a view fraction; a distance of 10
			// gives height 2.
			jltext.Height = 0.2 * pnear.DistanceTo(p5);
			jltext.ColorIndex = 30;
			jltext.Position = pnear.MidPointTo(p5, 0.5);
			jltext.ToDatabase();
		}
		public static void DrawLine(this Point3d start, Point3d end, Circle c1 = null, Circle c3 = null) { //DEBUG FUNCTION
			double vs = Sysvar.Double("VIEWSIZE");
			var l = new Line(start, end);
			l.ColorIndex = 8;
			l.ToDatabase();
			if (c1 != null) {
				// With VIEWSIZE 100 and a line length of 50, the radius is min(2, 7.5) = 2.
				c1.Center = l.StartPoint; c1.Radius = l.Length < 1e-7 ? vs * 0.02 : Min(vs * 0.02, 0.15 * l.Length); c1.ColorIndex = rand.Next(1, 11);
				c1.ToDatabase();
			}
			if (c3 != null) { c3.Radius = l.Length < 1e-7 ? vs * 0.01 : Maths.Min(vs * 0.01, 0.075 * l.Length); c3.ColorIndex = rand.Next(1, 11); c3.ToDatabase(); }
			// Lines shorter than 0.001 get no arrow.
			if (l.Length < 0.001) return;
			using (var dim = Curves.FromVertexs(new Point2d(0, 0), new Point2d(-2, -0.5), new Point2d(-2, 0.5), new Point2d(0, 0))) {
				dim.Rotate(Point3d.Origin, l.StartPoint.GetAngleTo(l.EndPoint));
				// Max makes the arrow at least 1% of VIEWSIZE; with VIEWSIZE 100 and length 50,
				// max(1, 2.5) = 2.5.
				dim.Scale(Point3d.Origin, l.Length < 1e-7 ? vs * 0.02 : Math.Max(vs * 0.01, 0.05 * l.Length));
				dim.Move(l.EndPoint.GetAsVector());
				dim.ToDatabase();
			}
		}
	}
}
