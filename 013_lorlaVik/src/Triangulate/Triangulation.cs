/*
 * Builds a Delaunay triangulation of scattered 3D points over the XY plane by the incremental
 * circumcircle method, carrying each point's Z along, and then interpolates heights from it. Each
 * constructor first turns its input (a point list, the corners of extents boxes, or drawing
 * objects) into PTS. Calculate then inserts the points one at a time into triangles stored as
 * index triples into the coordinate arrays. MakePtsFaces turns the surviving triples into Faces. Z
 * reads only Faces and PTS, so it can be called once construction has finished.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik.AutoCad;

namespace lorlaVik.Triangulate
{
    public class Triangulation
    {
        /// <summary>
        /// Used both as the width of the "Z is zero" test and as the XY distance under which two
        /// points count as the same position.
        /// </summary>
        internal const double DefaultPlaneDistanceTolerance = 1e-10;
        /// <summary>
        /// Number of triangles left after the helper triangle's vertices are removed; set from ntri
        /// once Calculate has returned.
        /// </summary>
        public int Count { get; private set; }
        /// <summary>
        /// Number of live triangles while Calculate runs; only slots 0 to ntri-1 of pt1, pt2, pt3,
        /// xc, yc and r are valid.
        /// </summary>
        private int ntri = 0;
        private int npts;
        /// <summary>
        /// pt1, pt2 and pt3 are parallel arrays; entry i holds the three vertex indices of triangle
        /// i into ptx, pty and ptz.
        /// </summary>
        private int[] pt1;
        private int[] pt2;
        private int[] pt3;
        /// <summary>
        /// Scratch edge list for one insertion: ed1[k] is the start index and ed2[k] the end index
        /// of a directed edge, and -1 marks an edge cancelled because it is shared.
        /// </summary>
        private int[] ed1;
        private int[] ed2;

        /// <summary>
        /// Slots 0 to npts-1 hold the input points in PTS order, and slots npts to npts+2 hold the
        /// three vertices of the enclosing helper triangle.
        /// </summary>
        private double[] ptx;
        private double[] pty;
        private double[] ptz;
        public List<Point3dCollection> Faces = new List<Point3dCollection>();
        public List<Point3d> PTS = new List<Point3d>();
        /// <summary>
        /// Filled only through the ObjectIdCollection constructor, with one source id per collected
        /// point.
        /// </summary>
        public List<ObjectId> IDS = new List<ObjectId>();
        #region "Public Methods"
        /// <summary>
        /// Calculate must run before Count and Faces are read, because MakePtsFaces reads ntri and
        /// the index arrays that Calculate fills.
        /// </summary>
        public Triangulation(List<Point3d> pts, bool skipzero = true, string cd = "")
        {
            Calculate(pts, skipzero, cd);
            Count = ntri;
            Faces = MakePtsFaces();
            EDs.Princ("Count=" + Count.ToString() + 
                " Faces=" + Faces.Count.ToString() +
                " pts=" + pts.Count.ToString() +
                " PTS=" + PTS.Count.ToString());
        }
        /// <summary>
        /// Uses the corners of every extents box as input points, filtered by skipzero and by XY
        /// duplicates in Triangulate.
        /// </summary>
        public Triangulation(List<Extents3d> exts, bool skipzero = true, string cd = "")
        {
            Triangulate(exts, skipzero, cd);
            Count = ntri;
            Faces = MakePtsFaces();
            EDs.Princ("Count=" + Count.ToString() +
                " Faces=" + Faces.Count.ToString() +
                " exts=" + exts.Count.ToString() +
                " PTS=" + PTS.Count.ToString());
        }
        /// <summary>
        /// Reads points from the drawing objects through GetPositions, which also refills IDS.
        /// </summary>
        public Triangulation(ObjectIdCollection ids, bool skipzero = true, string cd = "")
        {
            Triangulate(ids, skipzero, cd);
            Count = ntri;
            Faces = MakePtsFaces();
            EDs.Princ("Count=" + Count.ToString() +
                " Faces=" + Faces.Count.ToString() +
                " ids=" + ids.Count.ToString() +
                " PTS=" + PTS.Count.ToString());
        }
        /// <summary>
        /// Leaves Faces and PTS empty, so Z on such an instance returns its def argument.
        /// </summary>
        public Triangulation()
        {
        }
        #endregion
        /// <summary>
        /// Solves for the Z at (x, y) on the plane through the three given points. Example: for
        /// (0,0,0), (1,0,1) and (0,1,2) the normal is (-1,-2,1) and d is 0, giving z = x + 2y,
        /// which is 1 at (1,0).
        /// </summary>
        double equation_plane(double x, double y,
               double x1, double y1, double z1,
               double x2, double y2, double z2,
               double x3, double y3, double z3)
        {
            double a1 = x2 - x1;
            double b1 = y2 - y1;
            double c1 = z2 - z1;
            double a2 = x3 - x1;
            double b2 = y3 - y1;
            double c2 = z3 - z1;
            // The normal (a, b, c) is the cross product of the edge vectors P2-P1 and P3-P1.
            double a = b1 * c2 - b2 * c1;
            double b = a2 * c1 - a1 * c2;
            double c = a1 * b2 - b1 * a2;
            double d = (-a * x1 - b * y1 - c * z1);
            // A c of 0 means the plane is vertical (the triangle has no area in XY), so there is
            // no single Z and 0 is returned.
            return c == 0 ? 0 : (-a * x - b * y - d) / c;
        }
        /// <summary>
        /// Получить координату Z точки p по ранее триангулированной информации
        /// </summary>
        /// <param name="p">Точка, координату Z которой мы ищем</param>
        /// <param name="def">Значение по умолчанию, на случай, когда точка решительно за пределами cdtn</param>
        /// <returns>Значение Z, расчитанное по плоскому треугольнику</returns>
        public double Z(Point3d p, double def = 0)
        {
            // With no faces there is nothing to interpolate from, so the caller's default is
            // returned.
            if (Faces.Count == 0 || PTS.Count == 0) return def;
            // Only edge points closer than 100000 can replace def, so a point farther than that
            // from every edge keeps the caller's default.
            double minl = 100000;
            foreach (Point3dCollection face in Faces)
            {
                // The first face in Faces order that contains p decides the result through its
                // plane, even if edge candidates were already found.
                if (p.Inside(face))
                {
                    return equation_plane(p.X, p.Y,
                        face[0].X, face[0].Y, face[0].Z,
                        face[1].X, face[1].Y, face[1].Z,
                        face[2].X, face[2].Y, face[2].Z);
                }
                // For each of the three edges, the point p.Project returns for the edge's
                // endpoints is measured against p, and the nearest one seen so far supplies the
                // fallback Z.
                Point3d c0 = p.Project(face[0], face[1]);
                if (minl > p.DistanceTo(c0))
                {
                    minl = p.DistanceTo(c0);
                    def = c0.Z;
                }
                c0 = p.Project(face[2], face[1]);
                if (minl > p.DistanceTo(c0))
                {
                    minl = p.DistanceTo(c0);
                    def = c0.Z;
                }
                c0 = p.Project(face[0], face[2]);
                if (minl > p.DistanceTo(c0))
                {
                    minl = p.DistanceTo(c0);
                    def = c0.Z;
                }
            }
            return def;
        }
        /// <summary>
        /// Builds one three-point collection per live triangle, reading coordinates through the
        /// index arrays.
        /// </summary>
        public List<Point3dCollection> MakePtsFaces()
        {
            List<Point3dCollection> s = new List<Point3dCollection>();
            // ntri is 0 when fewer than three points were given, and the arrays were never
            // allocated in that case.
            if (ntri > 0)
            {
                for (int i = 0; i < ntri; i++)
                {
                    s.Add(new Point3dCollection() {
                        new Point3d(ptx[pt1[i]], pty [pt1[i]], ptz [pt1[i]]),
                        new Point3d(ptx[pt2[i]], pty [pt2[i]], ptz [pt2[i]]),
                        new Point3d(ptx[pt3[i]], pty [pt3[i]], ptz [pt3[i]])});
                }
            }
            return s;
        }
        /// <summary>
        /// Finds the circumcircle of a triangle in XY from the crossing of two perpendicular edge
        /// bisectors. It returns false for nearly collinear points. r receives the squared radius.
        /// Example: (0,0), (2,0), (0,2) gives centre (1,1) and r = 2.
        /// </summary>
        private bool circum(double x1, double y1, double x2, double y2, double x3, double y3, ref double xc, ref double yc, ref double r)
        {
            bool yes = true;
            double m1, m2, mx1, mx2, my1, my2;
            double dx, dy, rsqr;
            // All three Y values within 1e-6 of each other means the points are collinear on a
            // horizontal line and no bisector slope can be formed.
            if ((Math.Abs(y1 - y2) < 0.000001) && (Math.Abs(y2 - y3) < 0.000001))
            {
                yes = false;
                xc = x1;
                yc = y1;
                r = 1.0e+12;
            }
            else if (Math.Abs(y2 - y1) < 0.000001)
            {
                // Edge 1-2 is horizontal, so its bisector is the vertical line x = (x1+x2)/2.
                // Centre Y comes from the bisector of edge 2-3 at that x.
                m2 = -(x3 - x2) / (y3 - y2);
                mx2 = (x2 + x3) / 2.0;
                my2 = (y2 + y3) / 2.0;
                xc = (x2 + x1) / 2.0;
                yc = m2 * (xc - mx2) + my2;
            }
            else if (Math.Abs(y3 - y2) < 0.000001)
            {
                // Mirror case: edge 2-3 is horizontal, so the centre lies on x = (x2+x3)/2 and Y
                // comes from the bisector of edge 1-2.
                m1 = -(x2 - x1) / (y2 - y1);
                mx1 = (x1 + x2) / 2.0;
                my1 = (y1 + y2) / 2.0;
                xc = (x3 + x2) / 2.0;
                yc = m1 * (xc - mx1) + my1;
            }
            else
            {
                // Each bisector slope is the negative reciprocal of its edge slope.
                m1 = -(x2 - x1) / (y2 - y1);
                m2 = -(x3 - x2) / (y3 - y2);
                // Equal bisector slopes mean parallel bisectors, so the three points are collinear
                // and no centre exists.
                if (Math.Abs(m1 - m2) < 0.000001)
                {
                    yes = false;
                    xc = x1;
                    yc = y1;
                    r = 1.0e+12;
                }
                else
                {
                    mx1 = (x1 + x2) / 2.0;
                    mx2 = (x2 + x3) / 2.0;
                    my1 = (y1 + y2) / 2.0;
                    my2 = (y2 + y3) / 2.0;
                    // The crossing point of the two bisector lines y = m1(x-mx1)+my1 and y =
                    // m2(x-mx2)+my2.
                    xc = (m1 * mx1 - m2 * mx2 + my2 - my1) / (m1 - m2);
                    yc = m1 * (xc - mx1) + my1;
                }
            }
            // The squared distance from vertex 2 to the centre is stored as r, so callers compare
            // squared distances without a square root.
            dx = x2 - xc;
            dy = y2 - yc;
            rsqr = dx * dx + dy * dy;
            r = rsqr;
            return yes;
        }
        /// <summary>
        /// Выполнить триангуляцию области графов
        /// </summary>
        private void Triangulate(List<Extents3d> exts, bool skipzero, string cd = "")
        {
            // Collects the extents corners. A corner is skipped when skipzero is set and its Z is
            // zero, or when an earlier kept point has the same XY position, so the first Z seen
            // wins.
            List<Point3d> pts = new List<Point3d>();
            foreach (Extents3d ext in exts)
            {
                foreach (Point3d p in ext.Coordinates())
                {
                    double z = p.Z;
                    if (!(skipzero && z.Eq(0, DefaultPlaneDistanceTolerance)))
                    {
                        if (!pts.Any(x => x.NoZ().DistanceTo(p.NoZ()) < DefaultPlaneDistanceTolerance)) pts.Add(p);
                    }
                }
            }
            Calculate(pts, skipzero, cd);
        }
        private void Triangulate(ObjectIdCollection ids, bool skipzero, string cd = "")
        {
            // GetPositions replaces IDS with a new list holding one id per returned point.
            List<Point3d> pts = ids.GetPositions(ref IDS, skipzero, cd);
            Calculate(pts, skipzero, cd);
        }
        private void Calculate(List<Point3d> pts, bool skipzero, string cd = "")
        {
            // PTS takes the caller's list itself. The insertion loop reads only the coordinate
            // arrays copied from it.
            PTS = pts;
            npts = PTS.Count;
            // A triangle needs three points. With fewer, ntri stays 0 and no arrays are allocated.
            if (npts < 3) return;
            int i, j, k, l;
            int edge;
            bool dup;
            // Three extra slots hold the helper triangle vertices.
            ptx = new double[npts + 3];
            pty = new double[npts + 3];
            ptz = new double[npts + 3];
            // Space for at most 2n+1 triangles, plus an edge buffer three times that size because
            // each removed triangle contributes three edges.
            pt1 = new int[npts * 2 + 1];
            pt2 = new int[npts * 2 + 1];
            pt3 = new int[npts * 2 + 1];
            double[] xc = new double[npts * 2 + 1];
            double[] yc = new double[npts * 2 + 1];
            double[] r = new double[npts * 2 + 1];
            ed1 = new int[(npts * 2 + 1) * 3];
            ed2 = new int[(npts * 2 + 1) * 3];
            k = 0;
            for (i = 0; i < npts; i++)
            {
                Point3d p = pts[i];
                ptx[i] = p.X; pty[i] = p.Y; ptz[i] = p.Z;
                k++;
            }
            // The XY bounding box of the input decides how large the helper triangle must be.
            double pxmin = ptx[0], pxmax = pxmin, pymin = pty[0], pymax = pymin;
            for (i = 0; i < npts; i++)
            {
                if (ptx[i] < pxmin) pxmin = ptx[i];
                if (ptx[i] > pxmax) pxmax = ptx[i];
                if (pty[i] < pymin) pymin = pty[i];
                if (pty[i] > pymax) pymax = pty[i];
            }
            // The helper triangle reaches well beyond the bounding box. Example: points spanning
            // 0..10 in X and Y give dmax 10, mid (5,5) and vertices (-15,-5), (25,-5) and (5,25).
            double dx = pxmax - pxmin, dy = pymax - pymin, dmax;
            dmax = dx < dy ? dy : dx;
            double xmid = (pxmin + pxmax) / 2.0, ymid = (pymin + pymax) / 2.0;
            i = npts;
            ptx[i] = xmid - 2 * dmax;
            pty[i] = ymid - dmax;
            ptz[i] = 0;
            pt1[0] = i;
            i++;
            ptx[i] = xmid + 2 * dmax;
            pty[i] = ymid - dmax;
            ptz[i] = 0;
            pt2[0] = i;
            i++;
            ptx[i] = xmid;
            pty[i] = ymid + 2 * dmax;
            ptz[i] = 0;
            pt3[0] = i;
            ntri = 1;
            dup = circum(ptx[pt1[0]], pty[pt1[0]], ptx[pt2[0]], pty[pt2[0]], ptx[pt3[0]], pty[pt3[0]], ref xc[0], ref yc[0], ref r[0]);
            // Inserts each point: every triangle whose circumcircle strictly contains it is
            // removed, and the hole left behind is refilled with triangles fanned from the point.
            for (i = 0; i < npts; i++)
            {
                edge = 0;
                double xp = ptx[i], yp = pty[i];
                j = 0;
                while (j < ntri)
                {
                    dx = xc[j] - xp;
                    dy = yc[j] - yp;
                    // Strict comparison: a point exactly on a circumcircle leaves that triangle in
                    // place.
                    if (dx * dx + dy * dy < r[j])
                    {
                        ed1[edge] = pt1[j];
                        ed2[edge] = pt2[j];
                        edge++;
                        ed1[edge] = pt2[j];
                        ed2[edge] = pt3[j];
                        edge++;
                        ed1[edge] = pt3[j];
                        ed2[edge] = pt1[j];
                        edge++;
                        // Removes triangle j by copying the last live triangle into its slot. The
                        // j-- makes the loop test the moved triangle too.
                        ntri--;
                        pt1[j] = pt1[ntri];
                        pt2[j] = pt2[ntri];
                        pt3[j] = pt3[ntri];
                        xc[j] = xc[ntri];
                        yc[j] = yc[ntri];
                        r[j] = r[ntri];
                        j--;
                    }
                    j++;
                }
                j = 0;
                // An edge shared by two removed triangles appears once in each direction. Both
                // copies are marked -1, so only the outline of the hole remains.
                while (j < edge - 1)
                {
                    l = j + 1;
                    while (l < edge)
                    {
                        if ((ed1[j] == ed2[l]) && (ed2[j] == ed1[l]))
                        {
                            ed1[j] = -1;
                            ed2[j] = -1;
                            ed1[l] = -1;
                            ed2[l] = -1;
                        }
                        l++;
                    }
                    j++;
                }
                j = 0;
                int countO = 0;
                // Each remaining outline edge plus the new point i forms a new triangle, whose
                // circumcircle is computed for later insertions.
                while (j < edge)
                {
                    if (ed1[j] >= 0 && ed2[j] >= 0)
                    {
                        pt1[ntri] = ed1[j];
                        pt2[ntri] = ed2[j];
                        pt3[ntri] = i;
                        dup = circum(ptx[pt1[ntri]], pty[pt1[ntri]], ptx[pt2[ntri]], pty[pt2[ntri]], ptx[pt3[ntri]], pty[pt3[ntri]], ref xc[ntri], ref yc[ntri], ref r[ntri]);
                        if (!dup)
                        {
                            countO++;
                        }
                        ntri++;
                    }
                    j++;
                }
            }
            // Drops every triangle that still uses a helper vertex (index npts or above), leaving
            // only triangles between input points.
            j = 0;
            while (j < ntri)
            {
                if (pt1[j] >= npts || pt2[j] >= npts || pt3[j] >= npts)
                {
                    ntri--;
                    pt1[j] = pt1[ntri];
                    pt2[j] = pt2[ntri];
                    pt3[j] = pt3[ntri];
                    xc[j] = xc[ntri];
                    yc[j] = yc[ntri];
                    r[j] = r[ntri];
                    j--;
                }
                j++;
            }
        }
    }
}
