/*
 * Writes values to the active drawing's command line. It picks a format from the exact runtime
 * type of the object and adds an optional "name: " label in front. WriteLine always prints and
 * shows points as X,Y only. Princ also prints Z, accepts a List of Point3d and a ResultBuffer, and
 * prints nothing unless the shared developer flag is set. Both flags are read once, by the static
 * initializers, from the "Developed" setting through Regs.Get, so a later change to that setting
 * does not update them. Numbers and coordinates are formatted through Sysvar.Luprec with -1 as its
 * second argument.
 */
using ACD = Autodesk.AutoCAD.DatabaseServices;
using ACO = Autodesk.AutoCAD.ApplicationServices;
using ACSM = Autodesk.AutoCAD.Geometry;
using System;

namespace lorlaVik.AutoCad
{
    public static partial class EDs
    {
        /// <summary>
        /// notdevelop is the negation of a Regs.Get call with the same arguments as the one for
        /// isDeveloper. ClassPrinc and Princ test it to return before touching the editor.
        /// </summary>
        public static bool notdevelop = !Regs.Get("", "Developed", false, RegTFType.YesNo);
        public static bool isDeveloper = Regs.Get("", "Developed", false, RegTFType.YesNo);

        /// <summary>
        /// Types are matched by exact GetType equality, so a type not listed here falls to the last
        /// branch and prints its ToString with an " (UnKnown Type)" suffix. A Point3d prints as
        /// "name: X,Y" with Z dropped. A Point3dCollection prints one such line per point, each
        /// carrying the same label. For example, WriteLine(5, "n") prints "n: 5", and WriteLine(5)
        /// prints "5". This method does not check the developer flag.
        /// </summary>
        public static void WriteLine(Object o, string name = "")
        {
            var ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            if (o.GetType() == typeof(ACSM.Point3d))
            {
                ACSM.Point3d pt = (ACSM.Point3d)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") +
                            Sysvar.Luprec(pt.X, -1) + "," + Sysvar.Luprec(pt.Y, -1));
            }

            else if (o.GetType() == typeof(ACSM.Point3dCollection))
            {
                ACSM.Point3dCollection pts = (ACSM.Point3dCollection)o;
                if (pts != null)
                {
                    foreach (ACSM.Point3d pt in pts)
                        ed.WriteMessage("\n" + (name != "" ? name + ": " : "") +
                                Sysvar.Luprec(pt.X, -1) + "," + Sysvar.Luprec(pt.Y, -1));
                }
            }

            else if (o.GetType() == typeof(int))
            {
                int pt = (int)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + pt.ToString());
            }

            else if (o.GetType() == typeof(double))
            {
                double pt = (double)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") +
                                Sysvar.Luprec(pt, -1));
            }

            else if (o.GetType() == typeof(string))
            {
                string pt = (string)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + pt);
            }
            else
            {
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + o.ToString() + " (UnKnown Type)");
            }
        }


        public static void Msg(this object o)
        {

            if (notdevelop)
            {
                return;
            }
        }
        /// <summary>
        /// 클래스 출력
        /// </summary>
        public static void ClassPrinc(this object o, string name = "")
        {
            if (notdevelop) return;
            var ed = ACO.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            ed.WriteMessage("\n" + (name != "" ? name + ": " : ""));
        }

        /// <summary>
        /// 메시지 출력
        /// </summary>

        public static void Princ(Object o, string name = "")
        {
            // When the developer flag is off, nothing is printed and the active editor is never
            // looked up.
            if (notdevelop) return;
            var ed = ACO.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            // Unlike WriteLine, points here print all three coordinates as X,Y,Z.
            if (o.GetType() == typeof(ACSM.Point3d))
            {
                var pt = (ACSM.Point3d)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") +
                            Sysvar.Luprec(pt.X, -1) + "," + Sysvar.Luprec(pt.Y, -1) + "," + Sysvar.Luprec(pt.Z, -1));
            }

            else if (o.GetType() == typeof(ACSM.Point3dCollection))
            {
                var pts = (ACSM.Point3dCollection)o;
                if (pts != null)
                {
                    {
                        foreach (ACSM.Point3d pt in pts)
                            ed.WriteMessage("\n" + (name != "" ? name + ": " : "") +
                                    Sysvar.Luprec(pt.X, -1) + "," + Sysvar.Luprec(pt.Y, -1) + "," + Sysvar.Luprec(pt.Z, -1));
                    }
                }
            }

            else if (o as System.Collections.Generic.List<ACSM.Point3d> is System.Collections.Generic.List<ACSM.Point3d> pts)
            {
                foreach (ACSM.Point3d pt in pts)
                    ed.WriteMessage("\n" + (name != "" ? name + ": " : "") +
                            Sysvar.Luprec(pt.X, -1) + "," + Sysvar.Luprec(pt.Y, -1) + "," + Sysvar.Luprec(pt.Z, -1));
            }

            else if (o.GetType() == typeof(int))
            {
                int pt = (int)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + pt.ToString());
            }

            else if (o.GetType() == typeof(double))
            {
                double pt = (double)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + Sysvar.Luprec(pt, -1));
            }

            else if (o.GetType() == typeof(string))
            {
                string pt = (string)o;
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + pt);
            }
            else if (o.GetType() == typeof(ACD.ResultBuffer))
            {
                // Only this header line carries the label. Each entry then prints on its own line
                // without it.
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + "ResultBuffer");
                // Each entry is printed through WriteLine, so it appears even when not in
                // developer mode. An entry with a null Value prints an empty value.
                foreach (var res in (o as ACD.ResultBuffer).AsArray())
                    WriteLine("Type:" + res.TypeCode.ToString() + " - Value:" + res.Value?.ToString());
            }
            else
            {
                ed.WriteMessage("\n" + (name != "" ? name + ": " : "") + o.ToString() + " (UnKnown Type)");
            }
        }
    }
}
