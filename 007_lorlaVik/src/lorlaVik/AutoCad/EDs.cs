/*
 * Gives access to the active document: DOC, DB and ED get it through DBs, and the view and message
 * helpers work on its editor. The static notdevelop flag turns the zoom, pan and WriteLine paths
 * into no-ops. Msg, Princ and ClassPrinc go through WriteLine and are silenced with it, but Princ
 * and ClassPrinc still send their text to PrinterHelper. Zoom does the view arithmetic, and the
 * pan helpers only choose its arguments.
 */
using static Autodesk.AutoCAD.DatabaseServices.BlockTableRecord;
namespace lorlaVik.AutoCad
{
    public static class EDs
    {
        public static bool notdevelop;
        public static bool isDeveloper;

        public static void Regen()
        {
            DOC().Editor.Regen();
        }

        /// <summary>
        /// Recentres the view on pt and keeps the current size: with pMin equal to pMax, Zoom keeps
        /// the old width and height, and a factor of 1 leaves them unchanged.
        /// </summary>
        public static void ZoomPanToCenter(this Point3d pt)
        {
            if (notdevelop) return;
            if (DOC() is Document doc)
            {
                var ed = doc.Editor;
                if (ed is not null)
                {
                    Zoom(pt, pt, pt, 1);
                }
            }
        }

        public static void ZomToHereIfNotOnScreen(this Point3d pt)
        {
            if (notdevelop) return;
            var doc = DOC();
            if (doc is not null && !pt.IsPointInBound(doc.Database)) pt.ZoomPanToCenter();
        }

        /// <summary>
        /// Takes the current view centre shifted by (x, y). When no point from DbBoundPoints lies
        /// within 5 units of it, the view is recentred there and doubled in size. Example: centre
        /// (100,50) with x 10 gives (110,50); pMin works out to that same point, so Zoom keeps the
        /// old size, centres on (110,50) and multiplies width and height by 2.
        /// </summary>
        public static void ZomToHereIfNotOnScreen(this Editor ed, double x = 0, double y = 0)
        {
            if (notdevelop) return;
            var doc = ed.Document;
            var db = doc.Database;
            var pt3d1 = new Point3d(double.Parse(ed.GetCurrentView().CenterPoint.X.ToString()) + x,
                                    double.Parse(ed.GetCurrentView().CenterPoint.Y.ToString()) + y, 0);
            var pt2d = pt3d1.ToPoint2d();
            if (!DBs.DbBoundPoints(db).Any(p => p.GetDistanceTo(pt2d) < 5))
            {
                Zoom(new Point3d(2 * pt3d1.X - pt2d.X, 2 * pt3d1.Y - pt2d.Y, 0), pt3d1, new Point3d(0, 0, 0), 2);
            }
        }

        /// <summary>
        /// Sets the view centre to pCenter, or to the midpoint of pMin and pMax when pCenter is the
        /// origin, so the origin itself cannot be asked for as an explicit centre. Width and height
        /// are taken from the box only when both are positive, and then both are scaled by dFactor.
        /// Example: pMin (0,0), pMax (10,4), an origin centre and factor 1.5 give centre (5,2),
        /// width 15 and height 6.
        /// </summary>
        public static void Zoom(Point3d pMin, Point3d pMax, Point3d pCenter, double dFactor)
        {
            if (notdevelop) return;
            Document doc = DOC();
            if (doc is Document && doc.Editor is Editor ed)
            {
                using var view = ed.GetCurrentView();
                var center = pCenter == Point3d.Origin
                    ? new Point2d((pMin.X + pMax.X) / 2, (pMin.Y + pMax.Y) / 2)
                    : new Point2d(pCenter.X, pCenter.Y);
                var width = Math.Abs(pMax.X - pMin.X);
                var height = Math.Abs(pMax.Y - pMin.Y);
                if (width > 0 && height > 0)
                {
                    view.Width = width;
                    view.Height = height;
                }
                view.CenterPoint = center;
                view.Width *= dFactor;
                view.Height *= dFactor;

                ed.SetCurrentView(view);
            }
        }

        public static Document DOC() => DBs.curDoc();

        public static Database DB() => DBs.curDb();

        public static Editor ED() => DOC()?.Editor;
        /// <summary>
        /// Writes o to the editor, prefixed with "name : " when a name is given. Nothing is written
        /// while notdevelop is set or when o's text is empty.
        /// </summary>
        public static void WriteLine(object o, string name = "")
        {
            if (notdevelop || string.IsNullOrEmpty(o.ToString())) return;
            if (string.IsNullOrEmpty(name) ) ED().WriteMessage(o + Environment.NewLine);
            if(!string.IsNullOrEmpty(name)) 
                ED().WriteMessage(name + " : " + o + Environment.NewLine);
        }

        public static void Msg(this object o)
        {
            WriteLine(o);
        }

        public static void ClassPrinc(this object o, string name = "")
        {
            // Frame 0 is this method itself, so the file and method reported are those of this
            // helper, not the caller. GetFileName is null without debug symbols, and no file name
            // is shown then.
            var st = new StackTrace(0, true);
            var sf = st.GetFrame(0);
            var fileName = sf.GetFileName()?.Split("\\").LastOrDefault();
            var methodInfo = sf.GetMethod() as MethodInfo;

            string msg = "";
            msg += $"(File: {fileName}, Method: {methodInfo.Name}) - Place Debbuger here!";
            msg += Environment.NewLine + "currentData: " + o.ToJson();
            PrinterHelper.Print(msg);
            // PrinterHelper has already printed msg at this point, so the type suffix only shows
            // in the editor line.
            if (!string.IsNullOrEmpty(name)) msg += " (Türü: " + name + ")";
            WriteLine(msg);
        }

        /// <summary>
        /// Reports the same way as ClassPrinc, but as a plain static call. Here too the type label
        /// is added only after PrinterHelper has printed.
        /// </summary>
        public static void Princ(object o, string name = "")
        {
            var st = new StackTrace(0, true);
            var sf = st.GetFrame(0);
            var fileName = sf.GetFileName()?.Split("\\").LastOrDefault();
            var methodInfo = sf.GetMethod() as MethodInfo;
            string msg = "";
            msg += $"(File: {fileName}, Method: {methodInfo.Name}) - Place Debbuger here!";
            msg += Environment.NewLine + "currentData: " + o.ToJson();
            PrinterHelper.Print(msg);
            if (!string.IsNullOrEmpty(name)) msg += " (Type: " + name + ")";
            WriteLine(msg);
        }
    }
}
