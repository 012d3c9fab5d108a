/*
 * Lengthens selected concrete beams, stored as tagged Mlines, so each end reaches a neighbouring
 * beam it meets. Every tagged Mline with a Dimension is a possible target, but only the
 * preselected or newly picked beams are moved. For each of these, the start and then the end looks
 * for a target within 2000 units. The end vertex is then placed on that target's line, offset by
 * half of the target's first dimension value.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using lorlaVik.AutoCad;

namespace PrireTia
{
    internal static class BRTExtends
    {
        public static void BRTExtend(this System.Windows.Controls.Button BRTExtend)
        {
            var ed = Curs.Editor;
            ed.WriteMessage($"\nChương trình Kéo dài dầm Bê tông đến điểm giao cắt");
            // Each end may only reach a target whose MinDist from that end is less than this.
            double max = 2000d;
            ed.WriteMessage($"\nĐiều kiện: Khoảng cách Kéo dài mỗi phía không vượt quá {max}");
            var ids = MyCommands.prcq.ObjectIds;
            // With no preselection the user picks. DXF codes 0 (type MLINE), -3 (extended data)
            // and 1001 (application name) limit the pick to Mlines tagged with the beam's
            // application name.
            if (ids.Count == 0) ids = ed.Select(0, "MLINE", -3, 1001, ItemType.Beam.XName());
            if (ids.Count == 0) return;
            List<ObjectId> idss = Curs.Editor.SelectAll(0, "MLINE", -3, 1001, ItemType.Beam.XName());
            using (Curs.Document.LockDocument())
            {
                using (var tr = Curs.Start())
                {
                    var mls = new List<ItemSegment>();
                    foreach (var id in idss)
                    {
                        Mline? bm = tr.GetObject(id, OpenMode.ForWrite) as Mline;
                        ItemSegment pp = new ItemSegment(bm);
                        // Beams without a Dimension cannot be targets, so every match has a width
                        // to halve.
                        if (pp.Dimension == "") continue;
                        mls.Add(pp);
                    }
                    foreach (var id in ids)
                    {
                        ItemSegment seg = mls.FirstOrDefault(x => x.Mline.ObjectId == id);
                        if (seg == null) continue;
                        // The margin of 1 gives each target to only one end. A target at MinDist
                        // 300 from the start and 4800 from the end serves the start, since 300 <
                        // 4799. A target about equally far from both ends serves neither end.
                        ItemSegment match = mls.Where(x => x != seg && seg.StartPoint.MinDist(x.StartPoint, x.EndPoint) < max).OrderBy(x => seg.StartPoint.MinDist(x.StartPoint, x.EndPoint)).
                            FirstOrDefault(x => seg.StartPoint.MinDist(x.StartPoint, x.EndPoint) < seg.EndPoint.MinDist(x.StartPoint, x.EndPoint) - 1 && seg.StartPoint.CrossP(seg.EndPoint, x.StartPoint, x.EndPoint, Intersect.ExtendThis)); //Tìm những cái nối với Start
                        if (match != null)
                        {
                            EDs.Princ($"FOUND with start {seg.StartPoint.ToXY()} match={match.StartPoint.ToXY(match.EndPoint)}");
                            // Vertex 0 is the start. It is projected onto the target line and
                            // shifted with Polar by half of the target's first Dimension number,
                            // for example 110 for a value of 220, or 0 if no number parses.
                            seg.Mline.MoveVertexAt(0, seg.StartPoint.Project(match.StartPoint, match.EndPoint).Polar(seg.StartPoint, 0.5 * match.Dimension.SplitToDouble().FirstOrDefault()));


                        }
                        else EDs.Princ($"NOT Found with start {seg.StartPoint.ToXY()} match=");

                        match = mls.Where(x => x != seg && seg.EndPoint.MinDist(x.StartPoint, x.EndPoint) < max).OrderBy(x => seg.StartPoint.MinDist(x.StartPoint, x.EndPoint)).
                            FirstOrDefault(x => seg.StartPoint.MinDist(x.StartPoint, x.EndPoint) > seg.EndPoint.MinDist(x.StartPoint, x.EndPoint) + 1 && x.StartPoint.CrossP(x.EndPoint, seg.StartPoint, seg.EndPoint, Intersect.ExtendArgument)); //Tìm những cái nối với End
                        if (match != null)
                        {
                            EDs.Princ($"FOUND with end {seg.EndPoint.ToXY()} match={match.StartPoint.ToXY(match.EndPoint)}");
                            // The last vertex, at NumberOfVertices - 1, is the end, and it is
                            // placed in the same way.
                            seg.Mline.MoveVertexAt(seg.Mline.NumberOfVertices - 1, seg.EndPoint.Project(match.StartPoint, match.EndPoint).Polar(seg.EndPoint, 0.5 * match.Dimension.SplitToDouble().FirstOrDefault()));
                        }
                        else EDs.Princ($"NOT Found with end {seg.EndPoint.ToXY()} match=" );

                    }
                    tr.Commit();
                }
                ed.Regen();
            }

        }
    }
}
