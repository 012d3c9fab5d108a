/*
 * Draws the table of contents into the drawing and provides the editor helpers used to pick
 * regions and text for it. DrawToc builds a preview, lets the user drag it into place, and writes
 * it to the database. While dragging, the user can redefine the frame or copy the table text to
 * the clipboard. GetRegion and GetNText serve the definition side: they return either a picked
 * rectangle or a text value, written back through ref parameters. The remaining helpers test and
 * transform extents and collect block and text entities in one layout.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.DatabaseServices.Filters;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;
using System.Linq;
using lorlaVik;
using lorlaVik.AutoCad;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using System.Windows;

namespace AutoToc
{
    internal static class cmdAssignRegions
    {
        /// <summary>
        /// Builds the preview with empty extents and without fields, then loops while the jig
        /// returns a keyword. "Khung" rebuilds the preview inside a newly picked rectangle, and a
        /// height outside 0.001..1e10 ends the command. "Copy" ends the command once the text
        /// reaches the clipboard. Only AutoCAD runtime exceptions are caught here.
        /// </summary>
        public static void DrawToc(this List<BlockToPlot> CurrentBLS)
        {
            try
            {
                #region Prepare extents
                Extents3d toc3d = new Extents3d();
                var mvs = MarkupViews.CreateToc(CurrentBLS, false, false, toc3d);

                if (mvs.Any())
                {
                    #endregion

                    Point3d bp = Point3d.Origin;
                    string code = "";
                    var a = mvs.ToCollection().JigTranslationWithoutBasePoint(ref bp, "Khung Copy", ref code, "\nSpecify a location");

                    while (a == PromptStatus.Keyword)
                    {
                        if (code.Eq("Khung"))
                        {
                            toc3d = Curs.Editor.GetRectangle("\nSpecify first corner", "\nSecond corner");
                            if (toc3d.Height().Inside(0.001, 1e10) == false) return;

                            mvs = MarkupViews.CreateToc(CurrentBLS, false, false, toc3d);
                        }
                        else if (code.Eq("Copy"))
                        {
                            try
                            {
                                // Writes tab-separated rows under a header line: headers
                                // ["No","Name"] with one row ["1","A"] give "No\tName\n1\tA". If
                                // setting the clipboard throws, the loop prompts again.
                                string s = string.Join("\t", MarkupViews.headers) + "\n" + string.Join("\n", MarkupViews.strs.Select(x => string.Join("\t", x)));
                                System.Windows.Clipboard.SetText(s);
                                MSG.Show("Data was copied to the clipboard", Defs.Caption);
                                return;
                            }
                            catch { }
                        }
                        a = mvs.ToCollection().JigTranslationWithoutBasePoint(ref bp, "Khung Copy", ref code, "\nSpecify a location");
                    }

                    if (a == PromptStatus.OK)
                    {
                        bool UseField = Regs.Get(Defs.kpath, "UseField", true);
                        bool RealTable = Regs.Get(Defs.kpath, "RealTable", true);
                        // The final table is rebuilt with the UseField setting, because the
                        // preview never uses fields. It is then moved by the picked point's vector
                        // and added to the database.
                        mvs = MarkupViews.CreateToc(CurrentBLS, UseField, false, toc3d);

                        mvs.ToCollection().TransformBy(Matrix3d.Displacement(bp.GetAsVector()));
                        mvs.ToDatabase();
                        if (UseField && RealTable == false) Curs.Editor.Regen();
                    }
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                $"ee={ex}".WriteLine();
            }
        }
        /// <summary>
        /// True only when both width and height pass Inside for the given bounds.
        /// </summary>
        public static bool HasValue(this Extents3d e3d, double min = 0.001, double max = 1e15)
            => e3d.Width().Inside(min, max) && e3d.Height().Inside(min, max);
        /// <summary>
        /// The return value and the ref parameters report different results: a picked rectangle
        /// comes back as extents, while a text or constant comes back in value, with its source in
        /// kw. On input, value is the registry name under "History" for the constant prompt, and it
        /// is replaced by the stored string. A type matching "tag" or "Select" picks text directly.
        /// A type matching "con" asks for the constant.
        /// </summary>
        public static Extents3d GetRegion(this Editor ed, string variable, ref string kw, ref string value, ref string tag, string type, string mes1 = "\nSpecify first corner", string mes2 = "\nSecond corner")
        {
            Extents3d extents = new Extents3d();

            Point3d p1, p2;

            if (type.Any("tag"))
            {
                var tat = GetNText(ref tag, Defs.Vie());
                value = tat;
                kw = type;
                return extents;
            }
            else if (type.Any("Select"))
            {
                var tat = GetNText(ref tag, Defs.Vie());
                value = tat;
                kw = type;
                return extents;
            }
            else
            if (type.Any("con"))
            {
                var a1 = Vars.GetString(Defs.kpath + "\\History", value, "\nNhập giá trị mặc định cho [" + variable + "]", "", true);
                if (a1 != PromptStatus.OK) return extents;

                string val = Regs.Get<string>(Defs.kpath + "\\History", value);
                value = val;
                kw = type;
                return extents;
            }
            else
            {
                PromptPointOptions ppo = new PromptPointOptions(mes1);
                ppo.Keywords.Add("Exit");
                ppo.Keywords.Add("Constant");
                ppo.Keywords.Add("Select");
                ppo.Keywords.Add("None");
                ppo.Keywords.Default = "None";
                ppo.AllowNone = true;

                var ppr = ed.GetPoint(ppo);

                // Pressing Enter returns a status of None, which stores "None" in value and
                // returns empty extents.
                if (ppr.Status == PromptStatus.Keyword || ppr.Status == PromptStatus.None)
                {
                    if (ppr.Status == PromptStatus.None)
                    {
                        value = "None";
                        return extents;
                    }

                    kw = ppr.StringResult;

                    if (ppr.StringResult == "Constant")
                    {
                        var a1 = Vars.GetString(Defs.kpath + "\\History", value, "\nNhập giá trị mặc định cho [" + variable + "]", "", true);
                        if (a1 != PromptStatus.OK) return extents;

                        string val = Regs.Get<string>(Defs.kpath + "\\History", value);
                        value = val;
                        return extents;
                    }
                    else if (ppr.StringResult == "Select")
                    {
                        var tat = GetNText(ref tag, Defs.Vie());
                        value = tat;
                        return extents;
                    }
                    return extents;
                }

                if (ppr.Status != PromptStatus.OK)
                {
                    return extents;
                }

                p1 = ppr.Value.ToWCS();

                // The corner prompt is based on the raw picked point, and both corners are
                // converted to WCS for the extents.
                PromptCornerOptions pco = new PromptCornerOptions(mes2, ppr.Value);
                ppr = ed.GetCorner(pco);

                if (ppr.Status != PromptStatus.OK) return extents;
                p2 = ppr.Value.ToWCS();

                // Starting from a single point and adding the second corner keeps MinPoint and
                // MaxPoint ordered. For example, p1 (10,5) and p2 (2,8) give min (2,5) and max
                // (10,8).
                extents = new Extents3d(p1, p1);
                extents.AddPoint(p2);
                if (extents.HasValue())
                {

                    PromptSelectionResult ssr = ed.SelectCrossingWindow(p1, p2);

                }

                return extents;
            }
        }

        /// <summary>
        /// Returns the text of the nested entity picked, or "" when the prompt does not return OK.
        /// When the picked object's class name matches "attribute", its tag is also written into
        /// tag.
        /// </summary>
        public static string GetNText(ref string tag, bool vie = false)
        {
            Editor oEditor = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptNestedEntityOptions options = new PromptNestedEntityOptions(vie ? "\nLựa chọn đối tượng" : "\nSelect an entity:");

            var ppr = oEditor.GetNestedEntity(options);
            if (ppr.Status == PromptStatus.OK)
            {
                if (ppr.ObjectId.ObjectClass.Name.Any("attribute"))
                {
                    using var ac = Curs.Start();
                    AttributeReference attr = ac.GetObject(ppr.ObjectId, OpenMode.ForRead) as AttributeReference;
                    if (attr != null) tag = attr.Tag;
                    ac.Commit();
                }

                var t = ppr.ObjectId.GetText();

                return t;
            }

            return "";
        }

        /// <summary>
        /// Applies each matrix in order to the two corners only, then rebuilds ordered extents. For
        /// example, a displacement of (5,0,0) turns (0,0)-(2,1) into (5,0)-(7,1).
        /// </summary>
        public static Extents3d Trans(this Extents3d e3d, params Matrix3d[] m3ds)
        {
            Point3d p1 = e3d.MinPoint;
            Point3d p2 = e3d.MaxPoint;

            foreach (var m3d in m3ds)
            {
                p1 = p1.TransformBy(m3d);
                p2 = p2.TransformBy(m3d);
            }

            Extents3d e3dn = new(p1, p1);
            e3dn.AddPoint(p2);
            return e3dn;
        }

        /// <summary>
        /// Filters on DXF code 0 (entity type) for block references and text entities, and on code
        /// 410 (layout name) equal to CTAB.
        /// </summary>
        public static List<ObjectId> GetContentsInTab(this Editor ed, string CTAB)
            => Curs.Editor.SelectAll(0, "INSERT,*TEXT", 410, CTAB);

        public static List<Entity> DrawTOC()
        {
            return [];
        }
    }
}
