using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Linq;
using System.Linq.Expressions;

using WinForms = System.Windows.Forms;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using Acad = Autodesk.AutoCAD.ApplicationServices.Application;
using Doc = Autodesk.AutoCAD.ApplicationServices.Document;
using Db = Autodesk.AutoCAD.DatabaseServices.Database;
using Ed = Autodesk.AutoCAD.EditorInput.Editor;

using A = Autodesk.AutoCAD.DatabaseServices;

using M4 = Autodesk.AutoCAD.Geometry.Matrix3d;
using G = Autodesk.AutoCAD.Geometry;
using T = Autodesk.AutoCAD.DatabaseServices.DBText;


namespace lorlaVik.AutoCad
{
    public static class EDs
    {
        #region BASICS
        #region REGEN


        [DllImport("User32.dll")] static extern int SetForegroundWindow(IntPtr point);
        public static void Regen()
        {
            Doc doc = Acad.DocumentManager.MdiActiveDocument;
            doc.Editor.Regen();
        }

        #endregion
        #region Zom & Pan

        /// <summary>
        /// Posiziona la view centrata sul punto
        /// </summary>
        public static void ZoomPanToCenter(this Point3d pt)
        {
            Ed ed = Curs.Editor;
            using (ViewTableRecord vtr = ed.GetCurrentView())
            {
                Matrix3d map =
                    Matrix3d.Rotation(-vtr.ViewTwist, vtr.ViewDirection, vtr.Target) *
                    Matrix3d.Displacement(vtr.Target - Point3d.Origin) *
                    Matrix3d.PlaneToWorld(vtr.ViewDirection);
                // The inverse takes world coordinates into the view plane; multiplying by the UCS
                // matrix lets the input point be given in current UCS coordinates.
                map = (map.Inverse() * ed.CurrentUserCoordinateSystem);
                var pt2 = pt.TransformBy(map);
                // Only X and Y are used because the view center is a 2D point in the view plane.
                vtr.CenterPoint = new Point2d(pt2.X, pt2.Y);
                ed.SetCurrentView(vtr);
            }
        }
        /// <summary>
        /// Only X and Y of the point are used; Z is dropped.
        /// </summary>
        public static void ZomToHereIfNotOnScreen(this Point3d pt)
        { ZomToHereIfNotOnScreen(ED(), pt.X, pt.Y); }
        public static void ZomToHereIfNotOnScreen(this Ed ed, double x = 0, double y = 0)
        {
            Point3d pt = new Point3d(x, y, 0);

            Point3d viewCentro = Sysvar.Point3d("VIEWCTR");
            double viewWidth = Sysvar.Double("VIEWSIZE");
            //Point invisibile nel campo di visualizzazione
            if (viewCentro.Dist2d(pt) > viewWidth * 0.5) ZomToHere(ed, pt.X, pt.Y);
        }
        public static void ZomToHere(this Ed ed, double x = 0, double y = 0)
        {
            Point3d newPt = new Point3d(x, y, 0);
            Doc doc = Acad.DocumentManager.MdiActiveDocument;
            Db db = doc.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                using (ViewTableRecord vtr = doc.Editor.GetCurrentView())
                {
                    // Builds the view-to-world mapping in the same order as in Zoom: plane, then
                    // target displacement, then twist.
                    Matrix3d map1 = M4.PlaneToWorld(vtr.ViewDirection);
                    map1 = M4.Displacement(vtr.Target - Point3d.Origin) * map1;
                    Matrix3d map = M4.Rotation(-vtr.ViewTwist,
                                               vtr.ViewDirection,
                                               vtr.Target) * map1;

                    Point2d newCentPt = new Point2d();
                    // The mapping is inverted, as in Zoom, so the point is taken into view
                    // coordinates.
                    newPt = newPt.TransformBy(map.Inverse());
                    newCentPt = new Point2d(newPt.X, newPt.Y);

                    vtr.CenterPoint = newCentPt;
                    doc.Editor.SetCurrentView(vtr);
                }
                tr.Commit();
            }
        }
        public static void Zoom(this A.Extents3d e3d, double dFactor = 1)
        { Zoom(e3d.MinPoint, e3d.MaxPoint, new Point3d(), dFactor); }
        /// <summary>
        /// A zero pMin and pMax means fit the current space's extents; a non-zero pCenter keeps the
        /// current view size and recenters on it.
        /// </summary>
        public static void Zoom(Point3d pMin, Point3d pMax, Point3d pCenter, double dFactor)
        {
            Doc doc = Acad.DocumentManager.MdiActiveDocument;
            Db db = doc.Database;

            // Read before the branch so paper space and a model viewport inside a layout can be
            // told apart.
            int nCurVport = Maths.CInt(Acad.GetSystemVariable("CVPORT"));

            // Get the extents of the current space if no points 
            // or only a center point is provided
            // Check to see if Model space is the current space
            if (db.TileMode)
            {
                // Both corners at the origin mean no extents were given, so the drawing extents of
                // the current space are used instead.
                if (pMin.Equals(new Point3d()) &&
                               pMax.Equals(new Point3d()))
                {
                    pMin = db.Extmin;
                    pMax = db.Extmax;
                }
            }
            else
            {
                // Check to see if Paper space is the current space
                if (nCurVport == 1)
                {
                    // Get the extents of Paper space
                    if (pMin.Equals(new Point3d()) && pMax.Equals(new Point3d()))
                    {
                        pMin = db.Pextmin;
                        pMax = db.Pextmax;
                    }
                }
                else
                {
                    // Get the extents of Model space
                    if (pMin.Equals(new G.Point3d()) && pMax.Equals(new G.Point3d()))
                    {
                        pMin = db.Extmin;
                        pMax = db.Extmax;
                    }
                }
            }

            // Start a transaction
            using (Transaction acTrans = db.TransactionManager.StartTransaction())
            {
                // Get the current view
                using (ViewTableRecord acView = doc.Editor.GetCurrentView())
                {
                    Extents3d Ext;

                    // Translate WCS coordinates to DCS
                    Matrix3d matWCS2DCS;
                    matWCS2DCS = Matrix3d.PlaneToWorld(acView.ViewDirection);
                    matWCS2DCS = Matrix3d.Displacement(acView.Target - Point3d.Origin) * matWCS2DCS;
                    matWCS2DCS = Matrix3d.Rotation(-acView.ViewTwist, acView.ViewDirection, acView.Target) * matWCS2DCS;

                    // If a center point is specified, define the min 
                    // and max point of the extents
                    // for Center and Scale modes
                    if (pCenter.DistanceTo(Point3d.Origin) != 0)
                    {
                        pMin = new Point3d(pCenter.X - (acView.Width / 2), pCenter.Y - (acView.Height / 2), 0);
                        pMax = new Point3d((acView.Width / 2) + pCenter.X, (acView.Height / 2) + pCenter.Y, 0);
                    }

                    // Create an extents object using a line
                    using (var acLine = new A.Line(pMin, pMax))
                    {
                        Ext = new A.Extents3d(acLine.Bounds.Value.MinPoint, acLine.Bounds.Value.MaxPoint);
                    }

                    // calculate the ratio between the width and height of the current view
                    double dViewRatio;
                    // A view height of zero would make this ratio infinite or NaN.
                    dViewRatio = (acView.Width / acView.Height);

                    // Tranform the extents of the view
                    matWCS2DCS = matWCS2DCS.Inverse();
                    Ext.TransformBy(matWCS2DCS);

                    // Calculate the new width and height of the current view
                    double dWidth;
                    double dHeight;
                    Point2d NewCentPt;

                    // Get the center of the view
                    if (pCenter.DistanceTo(Point3d.Origin) != 0)
                    {
                        // Let's use the center point and scale factor 
                        dWidth = acView.Width;
                        dHeight = acView.Height;
                        // With a center point, the center is moved into view coordinates whatever
                        // dFactor is.
                        pCenter = pCenter.TransformBy(matWCS2DCS);
                        NewCentPt = new Point2d(pCenter.X, pCenter.Y);
                    }
                    else // Let's calculate the min,max and center points
                    {
                        dWidth = Ext.MaxPoint.X - Ext.MinPoint.X;
                        dHeight = Ext.MaxPoint.Y - Ext.MinPoint.Y;
                        NewCentPt = new Point2d(((Ext.MaxPoint.X + Ext.MinPoint.X) * 0.5),
                                                ((Ext.MaxPoint.Y + Ext.MinPoint.Y) * 0.5));
                    }
                    // Check to see if the new width fits in current window
                    if (dWidth > (dHeight * dViewRatio)) dHeight = dWidth / dViewRatio;

                    // Resize and scale the view
                    if (dFactor != 0)
                    {
                        // dFactor scales the fitted size: 2 shows twice the area (zoomed out), 0.5
                        // half of it; 0 leaves the view size unchanged.
                        acView.Height = dHeight * dFactor;
                        acView.Width = dWidth * dFactor;
                    }

                    // Set the new center of the view
                    $"pNewCentPt={NewCentPt}".Princ();
                    acView.CenterPoint = NewCentPt;

                    // Update the view
                    doc.Editor.SetCurrentView(acView);
                }
                // Commit the changes
                acTrans.Commit();
            }
        }

        #endregion

        #region DOC & DB
        public static Doc Document => Acad.DocumentManager.MdiActiveDocument;
        public static Db Database => HostApplicationServices.WorkingDatabase;
        public static Ed Editor => Curs.Editor;

        public static Autodesk.AutoCAD.ApplicationServices.Document DOC() => Acad.DocumentManager.MdiActiveDocument;
        public static Autodesk.AutoCAD.DatabaseServices.Database DB() => HostApplicationServices.WorkingDatabase;
        public static Autodesk.AutoCAD.EditorInput.Editor ED() => Curs.Editor;
        #endregion        
        #region DESKTOP POLICY => TERMINAL & DIALOG
        public static List<string> Messages = new List<string>();
        /// <summary>
        /// Both flags read the same registry value, so notdevelop is always the opposite of
        /// isDeveloper.
        /// </summary>
        public static bool notdevelop => !Regs.Get<bool>("", "Developed", false, RegTFType.YesNo);
        public static bool isDeveloper => Regs.Get<bool>("", "Developed", false, RegTFType.YesNo);
        /// <summary>
        /// Shown only to developers; the text is the member name of the captured value followed by
        /// its ToString().
        /// </summary>
        public static void Msg(this object o, string caption = "")
        {
            if (notdevelop) return;
            Princ(o, caption);
            MessageBox.Show(Utils.GetMemberName(() => o) + "=" + o.ToString(), caption);
        }        
        public static string XY(this Autodesk.AutoCAD.DatabaseServices.Curve cv, int i = 3, string split = " ") => Start(cv, i) + split + End(cv, i);
        public static string XYZ(this Autodesk.AutoCAD.DatabaseServices.Curve cv, int i = 3, string split = " ") => Start(cv, i, true) + split + End(cv, i, true);
        /// <summary>
        /// i is the number of decimals passed to the ToString overload; z adds the Z coordinate
        /// after another comma.
        /// </summary>
        public static string Start(this Autodesk.AutoCAD.DatabaseServices.Curve cv, int i = 3, bool z = false) => cv.StartPoint.X.ToString(i) + "," + cv.StartPoint.Y.ToString(i) + (z ? "," + cv.StartPoint.Z.ToString(i) : "");
        public static string End(this Autodesk.AutoCAD.DatabaseServices.Curve cv, int i = 3, bool z = false) => (cv.EndPoint.X.ToString(i) + "," + cv.EndPoint.Y.ToString(i) + (z ? "," + cv.EndPoint.Z.ToString(i) : ""));
        public static WinForms.DialogResult Message(this object o, string caption = "", WinForms.MessageBoxButtons btn = MessageBoxButtons.YesNoCancel, WinForms.MessageBoxIcon icon = MessageBoxIcon.Exclamation) => MessageBox.Show(o.ToString(), caption, btn, icon);
        public static void ClassPrinc(this object o, string name = "", bool full = true)
        {
            // Null objects and non-developer sessions print nothing.
            if (lorlaVik.AutoCad.EDs.notdevelop || o == null) return;
            if (name != "") WriteLine("\n" + name + ": ");
            WriteLine((full ? XmlIOs.ToXE(o) : XmlIOs.ToXENotFull(o)).ToString());
        }
        public static void Princ(this object o, string name = "")
        {
            if (lorlaVik.AutoCad.EDs.notdevelop || o == null) return;
            string msg = o.PrincToString(name);
            if (msg != "")
            {
                // Every printed message is also kept in Messages, which is never cleared here, so
                // it grows for the whole session.
                Messages.Add(msg);
                System.Diagnostics.Debug.Print(msg);
                Ed ed = Curs.Editor;
                if (ed != null) ed.WriteMessage(msg);
            }
        }
        /// <summary>
        /// Unlike Princ, this writes even when the developer flag is off, and does not go to the
        /// debug output.
        /// </summary>
        public static void WriteLine(this object o, string name = "")
        {
            if (o == null) return;
            string msg = o.PrincToString(name);
            if (msg != "")
            {
                Messages.Add(msg);
                Ed ed = Curs.Editor;
                if (ed != null) ed.WriteMessage(msg);
            }
        }
        /// <summary>
        /// Each entry starts with a newline so lines written to the command line do not run
        /// together; a non-empty name becomes a "name: " prefix.
        /// </summary>
        public static string PrincToString(this object o, string name = "")
        {
            string msg = "";
            // Exact type checks are used, so subclasses fall through to the unknown-type branch; a
            // null o throws here.
            if (o.GetType() == typeof(G.Point3d))
            {
                G.Point3d p = (G.Point3d)o;
                msg = "\n" + (name != "" ? name + ": " : "") + p.X.Luprec(-1) + "," + p.Y.Luprec(-1) + "," + p.Z.Luprec(-1);
            }
            else if (o.GetType() == typeof(G.Point3dCollection))
            {
                G.Point3dCollection pl = (G.Point3dCollection)o;
                if (pl != null)
                    foreach (G.Point3d p in pl)
                        msg += "\n" + (name != "" ? name + ": " : "") + p.X.Luprec(-1) + "," + p.Y.Luprec(-1) + "," + p.Z.Luprec(-1);
            }
            else if (o is List<G.Point3d> lst)
            {
                foreach (G.Point3d p in lst)
                    msg += "\n" + (name != "" ? name + ": " : "") + p.X.Luprec(-1) + "," + p.Y.Luprec(-1) + "," + p.Z.Luprec(-1);
            }
            else if (o.GetType() == typeof(bool))
            {
                bool b = (bool)o;
                msg = "\n" + (name != "" ? name + ": " : "") + b.ToString();
            }
            else if (o.GetType() == typeof(int))
            {
                int b = (int)o;
                msg = "\n" + (name != "" ? name + ": " : "") + b.ToString();
            }
            else if (o.GetType() == typeof(double))
            {
                double b = (double)o;
                msg = "\n" + (name != "" ? name + ": " : "") + b.Luprec(-1);
            }
            else if (o.GetType() == typeof(string))
            {
                string b = (string)o;
                msg = "\n" + (name != "" ? name + ": " : "") + b;
            }
            else if (o.GetType() == typeof(A.ResultBuffer))
            {
                msg = "\n" + (name != "" ? name + ": " : "") + "ResultBuffer";
                foreach (A.TypedValue tv in (o as A.ResultBuffer).AsArray())
                    msg += "\nType:" + tv.TypeCode + " - Value:" + tv.Value;
            }
            else
                msg = "\n" + (name != "" ? name + ": " : "") + o.ToString() + " (UnKnown Type)";
            return msg;
        }
        public static void ExportToNotepad(this string txt, string Caption = null)
        {
            // Reuses a running editor instance if there is one, otherwise starts one.
            Process proc = Process
                .GetProcessesByName("notepad++").FirstOrDefault() ??
                Process.Start("notepad++.exe");
            if (proc != null)
            {
                // Empty text shows a notice instead of pasting, so the clipboard is left
                // unchanged.
                if (txt == null || txt == "")
                {
                    txt = "Nothing in Clipboard!";
                    txt.Princ();

                    WinForms.MessageBox.Show(txt, Caption ?? "vallaVan");
                }
                else
                {
                    // Setting the clipboard needs an STA thread.
                    Clipboard.SetText(txt);
                    // A process that has just been started may not have a main window yet, so the
                    // handle can be zero and the keys then go to whatever window has focus.
                    IntPtr h = proc.MainWindowHandle;
                    SetForegroundWindow(h);
                    // The keystrokes open a new tab, paste the clipboard, then move to the end of
                    // the text; their order matters.
                    WinForms.SendKeys.SendWait("^{n}");
                    WinForms.SendKeys.SendWait("^{v}");
                    WinForms.SendKeys.SendWait("^{END}");
                }
            }
        }
        #endregion
        #endregion
    }
}
