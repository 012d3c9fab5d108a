/*
 * Moves and resizes the current view of the active document, and gives shortcuts to the active
 * document, its editor and the working database. Each view method reads the current
 * ViewTableRecord and builds the eye-to-world matrix from the view's direction, target and twist.
 * It inverts that matrix so a world point lands in view coordinates, then writes a new CenterPoint
 * back through SetCurrentView; Zoom also writes a new height and width. ZomToHereIfNotOnScreen
 * uses the VIEWCTR and VIEWSIZE system variables to decide whether a pan is needed, and then hands
 * off to ZomToHere. Zoom reports its new center through Princ.
 */
using System.Windows;

using ACO = Autodesk.AutoCAD.ApplicationServices;
using ACE = Autodesk.AutoCAD.EditorInput;
using ADB = Autodesk.AutoCAD.DatabaseServices;
using ACSM = Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad
{
    public static partial class EDs
    {
        public static void Regen()
        {
            ACO.Core.Application.DocumentManager.MdiActiveDocument.Editor.Regen();
        }

        /// <summary>
        /// Pans so that pt sits at the center of the screen, without changing the view size. pt is
        /// read as coordinates in the current UCS: the UCS-to-world matrix is applied first, then
        /// world-to-eye, and the X and Y of the result become the view center.
        /// </summary>
        public static void ZoomPanToCenter(this ACSM.Point3d pt)
        {
            ACE.Editor tc_Ed = ACO.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            using (ADB.ViewTableRecord view = tc_Ed.GetCurrentView())
            {
                // Eye-to-world is built from PlaneToWorld of the view direction, moved to the
                // target, then rotated by the negative twist about the view direction through the
                // target. The inverse maps world points into eye coordinates. Matrix3d products
                // apply the right-hand factor first, so the order of the factors matters.
                ACSM.Matrix3d matWorldToEye = ACSM.Matrix3d.Rotation(-view.ViewTwist, view.ViewDirection, view.Target) *
                    ACSM.Matrix3d.Displacement(view.Target - ACSM.Point3d.Origin) * ACSM.Matrix3d.PlaneToWorld(view.ViewDirection); matWorldToEye = matWorldToEye.Inverse();

                ACSM.Matrix3d matUCSToWorld = tc_Ed.CurrentUserCoordinateSystem; // View to dispalay.
                // matDisplay applies UCS-to-world first, then world-to-eye.
                ACSM.Matrix3d matDisplay = matWorldToEye * matUCSToWorld;

                ACSM.Point3d pt3DInAnotherUCS = pt.TransformBy(matDisplay);
                ACSM.Point2d pt2DInAnotherUCS = new ACSM.Point2d(pt3DInAnotherUCS.X, pt3DInAnotherUCS.Y);

                view.CenterPoint = pt2DInAnotherUCS;
                tc_Ed.SetCurrentView(view);
            }

        }
        /// <summary>
        /// The point's Z is dropped; only X and Y are passed to the editor overload.
        /// </summary>
        public static void ZomToHereIfNotOnScreen(this ACSM.Point3d pt)
            => ZomToHereIfNotOnScreen(ED(), pt.X, pt.Y);
        /// <summary>
        /// Pans to (x, y, 0) only when that point is farther from VIEWCTR than half of VIEWSIZE.
        /// For example, with VIEWCTR at (0,0) and VIEWSIZE 100, a point at (60,0) gives 60 &gt; 50
        /// and the view pans, while (40,0) leaves the view alone. The test uses only the height, so
        /// it is a circle around the center rather than the window rectangle.
        /// </summary>
        public static void ZomToHereIfNotOnScreen(this ACE.Editor ed, double x = 0, double y = 0)
        {
            ACSM.Point3d _clickPos = new ACSM.Point3d(x, y, 0);

            // 2. 카메라 정보 가져오기
            // VIEWCTR: 화면 중심의 좌표 (World Coordinate)
            ACSM.Point3d viewCenter = Sysvar.Point3d("VIEWCTR");

            // VIEWSIZE: 화면에 보이는 세로 높이
            double viewHeight = Sysvar.Double("VIEWSIZE");

            if (viewCenter.Dist2d(_clickPos) > 0.5 * viewHeight)
                ed.ZomToHere(_clickPos.X, _clickPos.Y);
        }
        /// <summary>
        /// Pans so that (x, y, 0) becomes the view center and keeps the view's height and width.
        /// Unlike ZoomPanToCenter, the point is not passed through the UCS matrix, so x and y are
        /// read as world coordinates.
        /// </summary>
        static void ZomToHere(this ACE.Editor ed, double x = 0, double y = 0)
        {
            ACSM.Point3d _clickPos = new ACSM.Point3d(x, y, 0);
            ACO.Document tc_Doc = ACO.Core.Application.DocumentManager.MdiActiveDocument;
            ADB.Database tc_Db = tc_Doc.Database;

            using (ADB.Transaction tc_Trans = tc_Db.TransactionManager.StartTransaction())
            {
                using (ADB.ViewTableRecord view = tc_Doc.Editor.GetCurrentView())
                {
                    // This is the same eye-to-world chain as in ZoomPanToCenter, built one step at
                    // a time: plane-to-world, then displacement, then twist rotation, with each
                    // new factor multiplied on the left.
                    ACSM.Matrix3d matWCS2DCS = ACSM.Matrix3d.PlaneToWorld(view.ViewDirection);
                    matWCS2DCS = ACSM.Matrix3d.Displacement(view.Target - ACSM.Point3d.Origin)
                       * matWCS2DCS;
                    matWCS2DCS = ACSM.Matrix3d.Rotation(-view.ViewTwist,
                           view.ViewDirection,
                           view.Target)
                           * matWCS2DCS;

                    ACSM.Point2d pNewCentPt = new ACSM.Point2d();

                    // The eye-to-world matrix is inverted, as in ZoomPanToCenter and Zoom, so the
                    // point is taken into view coordinates.
                    matWCS2DCS = matWCS2DCS.Inverse();
                    _clickPos = _clickPos.TransformBy(matWCS2DCS);
                    pNewCentPt = new ACSM.Point2d(_clickPos.X, _clickPos.Y);

                    view.CenterPoint = pNewCentPt;

                    tc_Doc.Editor.SetCurrentView(view);
                }
                tc_Trans.Commit();
            }
        }
        /// <summary>
        /// Sets the view to show a box, or to center on a point, scaled by dFactor. When pMin and
        /// pMax are both the origin, the box becomes the drawing extents. A pCenter other than the
        /// origin overrides the box with a view-sized one around pCenter. A dFactor of 0 keeps the
        /// current view size and changes only the center. Because a point at the origin counts as
        /// no input, the origin itself cannot be used as a center.
        /// </summary>
        public static void Zoom(ACSM.Point3d pMin, ACSM.Point3d pMax, ACSM.Point3d pCenter, double dFactor)
        {
            ACO.Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            ADB.Database dataBase = doc.Database;
            int nCurVport = System.Convert.ToInt32(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CVPORT"));

            // pMin과 pMax가 Origin일때, 즉 zoom시 입력요소가 없을 때 전체 줌으로 전환
            if (dataBase.TileMode)
            {
                // In model space (TileMode true), the model extents fill in an empty box.
                if (pMin.Equals(new ACSM.Point3d()) && pMax.Equals(new ACSM.Point3d()))
                {
                    pMin = dataBase.Extmin;
                    pMax = dataBase.Extmax;
                }

            }
            // 2D 레이아웃
            else
            {
                // In a layout, CVPORT 1 is the paper space viewport, so the paper extents are
                // used. With a floating viewport active, the model extents are used instead.
                if (nCurVport == 1)
                {
                    if (pMin.Equals(new ACSM.Point3d()) && pMax.Equals(new ACSM.Point3d()))
                    {
                        pMin = dataBase.Pextmin;
                        pMax = dataBase.Pextmax;
                    }
                }
                else
                {
                    if (pMin.Equals(new ACSM.Point3d()) && pMax.Equals(new ACSM.Point3d()))
                    {
                        pMin = dataBase.Extmin;
                        pMax = dataBase.Extmax;
                    }
                }
            }

            using (ADB.Transaction acTrans = dataBase.TransactionManager.StartTransaction())
            {
                using (ADB.ViewTableRecord view = doc.Editor.GetCurrentView())
                {
                    ADB.Extents3d tDisplayArea;
                    ACSM.Matrix3d matWCS2DCS;
                    matWCS2DCS = ACSM.Matrix3d.PlaneToWorld(view.ViewDirection);
                    matWCS2DCS = ACSM.Matrix3d.Displacement(view.Target - ACSM.Point3d.Origin)
                       * matWCS2DCS;
                    matWCS2DCS = ACSM.Matrix3d.Rotation(-view.ViewTwist,
                           view.ViewDirection,
                           view.Target)
                           * matWCS2DCS;

                    // A center other than the origin replaces the box with one the size of the
                    // current view, placed around pCenter.
                    if (pCenter.DistanceTo(ACSM.Point3d.Origin) != 0)
                    {
                        pMin = new ACSM.Point3d(pCenter.X - (view.Width / 2), pCenter.Y - (view.Height / 2), 0);
                        pMax = new ACSM.Point3d((view.Width / 2) + pCenter.X, (view.Height / 2) + pCenter.Y, 0);
                    }

                    // A temporary Line from pMin to pMax gives, through its Bounds, true minimum
                    // and maximum corners even when pMin is not the lower-left one. The line is
                    // never added to the database and is disposed at once.
                    using (ADB.Line line = new ADB.Line(pMin, pMax))
                    {
                        tDisplayArea = new ADB.Extents3d(line.Bounds.Value.MinPoint,
                                                           line.Bounds.Value.MaxPoint);
                    }
                    double tDispRatio = view.Width / view.Height;

                    matWCS2DCS = matWCS2DCS.Inverse();
                    tDisplayArea.TransformBy(matWCS2DCS);

                    double width, height;
                    ACSM.Point2d tNewCentPt;
                    // With a center, the width and height stay those of the current view, and
                    // pCenter itself is taken into view coordinates. Without one, the size and
                    // center come from the transformed box.
                    if (pCenter.DistanceTo(ACSM.Point3d.Origin) != 0)
                    {
                        width = view.Width;
                        height = view.Height;
                        // dFactor가 0이면 중앙만 바꿈
                        // pCenter is moved into view coordinates whatever the factor.
                        pCenter = pCenter.TransformBy(matWCS2DCS);
                        tNewCentPt = new ACSM.Point2d(pCenter.X, pCenter.Y);
                    }
                    else
                    {
                        width = tDisplayArea.MaxPoint.X - tDisplayArea.MinPoint.X;
                        height = tDisplayArea.MaxPoint.Y - tDisplayArea.MinPoint.Y;
                        tNewCentPt = new ACSM.Point2d(((tDisplayArea.MaxPoint.X +
                                          tDisplayArea.MinPoint.X) * 0.5),
                                              ((tDisplayArea.MaxPoint.Y +
                                          tDisplayArea.MinPoint.Y) * 0.5));
                    }

                    // Raises the height to keep the window's width-to-height ratio. For example, a
                    // 200 by 100 view gives a ratio of 2; a box 300 wide and 100 high has 300 >
                    // 200, so the height becomes 150. A box that is tall for the ratio keeps its
                    // own width and height unchanged.
                    if (width > (height * tDispRatio)) height = width / tDispRatio;

                    // Continuing that example, a dFactor of 2 sets the height to 300 and the width
                    // to 600, showing twice the area around the same center.
                    if (dFactor != 0)
                    {
                        view.Height = height * dFactor;
                        view.Width = width * dFactor;
                    }
                    // Printed only in developer mode.
                    Princ("pNewCentPt=" + tNewCentPt.ToString());
                    view.CenterPoint = tNewCentPt;

                    doc.Editor.SetCurrentView(view);
                }
                acTrans.Commit();
            }
        }

        /// <summary>
        /// DOC and ED read the active document. DB returns HostApplicationServices.WorkingDatabase,
        /// the database current for API work, which can differ from the active document's database.
        /// </summary>
        public static ACO.Document DOC()
        {
            return ACO.Core.Application.DocumentManager.MdiActiveDocument;
        }

        public static ADB.Database DB()
        {
            return ADB.HostApplicationServices.WorkingDatabase;
        }

        public static ACE.Editor ED()
            => ACO.Core.Application.DocumentManager.MdiActiveDocument.Editor;
    }
}
