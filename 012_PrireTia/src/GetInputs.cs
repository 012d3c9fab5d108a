/*
 * Gathers drawing inputs for an AutoCAD plug-in: floor names ordered top to bottom, level lines
 * named from nearby text, a picked axis turned into a transform, and color and layer samples for
 * beams and columns. FindTextLoop fills the shared MyCommands.MS.Levels list. LoadPipeAndLine then
 * sorts that list by elevation and binds it to the per-level rows and the base-level combo boxes.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using lorlaVik;
using lorlaVik.AutoCad;
using BaseObject = lorlaVik.AutoCad.BaseObject;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.BoundaryRepresentation;
using System.Windows;
using System.Windows.Controls;

using jalviRen;

namespace PrireTia;

internal static class GetInputs
{

  /// <summary>
  /// Returns five basement names plus 1FL to nFL, highest first. The format "0FL" copies F and L
  /// literally, so n = 2 gives 2FL, 1FL, B1F, B2F, B3F, B4F, B5F.
  /// </summary>
  public static List<string> GetFloors(int n = 20)
  {
    var lst = new List<string>() { "B1F", "B2F", "B3F", "B4F", "B5F" };
    for (int i = 1; i <= n; i++) lst.Add(i.ToString("0FL"));
    return SortFloorLevel(lst);
  }

  /// <summary>
  /// Sorts by the negated floor number, so upper floors come first and basements follow in B1F, B2F
  /// order.
  /// </summary>
  public static List<string> SortFloorLevel(this List<string> lst) => lst.OrderBy(x => -FLToInt(x)).ToList();

  /// <summary>
  /// Reads the number left after stripping the floor markers and negates it for names containing B,
  /// so "B3F" maps to -3 and "12FL" to 12.
  /// </summary>
  static int FLToInt(this string str) => (str.Any("B") ? -1 : 1) * str.Rem("FL", "B", "F", "L").ToInt();

  /// <summary>
  /// Walks the curves bottom to top and adds each to MyCommands.MS.Levels. added keeps the Y values
  /// already used, within 3 units, and each label taken is removed from txts, so repeated passes
  /// reuse neither a height nor a label.
  /// </summary>
  public static List<Curve> FindTextLoop(this List<Curve> cvs, Matrix3d m3d, ref List<double> added, ref List<DBText> txts, bool first = true)
  {
    var ret = new List<Curve>() { };
    foreach (var cv in cvs.OrderBy(x => x.StartPoint.Y).ToList())
    {
      if (added.Any(x => x.Eq(cv.StartPoint.Y, 3))) continue;

      // On the first pass this takes the lowest text whose bottom lies above the line and less
      // than 1000 units above it. Later passes take the text whose center is within three text
      // heights of the line, nearest first.
      DBText txt = first ? txts.Where(x => x.MinPoint().Y > cv.StartPoint.Y).OrderBy(x => x.MinPoint().Y).FirstOrDefault(x => x.MinPoint().Y - cv.StartPoint.Y < 1000) : txts.Where(x => x.MiddleCenter().Y.Eq(cv.StartPoint.Y, 3 * x.Height)).OrderBy(x => (x.MiddleCenter().Y - cv.StartPoint.Y).Abs()).FirstOrDefault();
      // With no matching text, the level is named by the current level count, such as "4" when
      // four levels exist.
      var txt1 = txt != null ? txt.TextString : MyCommands.MS.Levels.Count.ToString();
      // Only a matched text with an empty string leaves the curve unnamed, and such a curve is
      // returned.
      if (!string.IsNullOrEmpty(txt1))
      {
        MyCommands.MS.Levels.Add(new NamedLine(cv, m3d, txt1));
        txts.Remove(txt);
        added.Add(cv.StartPoint.Y);
      }
      else ret.Add(cv);
    }
    return ret;
  }

  public static Matrix3d RotateByAxis(this Editor ed)
  {
    var p1 = Point3d.Origin;
    var p2 = Point3d.Origin;
    return ed.RotateByAxis(ref p1, ref p2);
  }
  /// <summary>
  /// If the base-point prompt is cancelled or answered with Enter, this returns Identity and leaves
  /// p1 and p2 unchanged.
  /// </summary>
  public static Matrix3d RotateByAxis(this Editor ed, ref Point3d p1, ref Point3d p2)
  {
    var ppop = new PromptPointOptions("\nSpecify base point");
    ppop.AllowNone = true;
    var ppr = ed.GetPoint(ppop);
    if (ppr.Status != PromptStatus.OK) return Matrix3d.Identity;
    p1 = ppr.Value.ToWCS();
    ppop.Message = "\nSpecify directional point";
    ppop.BasePoint = ppr.Value;
    ppop.UseBasePoint = true;
    ppr = ed.GetPoint(ppop);
    // With no direction pick, p2 lies 10000 units along +X from p1, so the angle is zero and only
    // the shift to the origin remains.
    p2 = ppr.Status == PromptStatus.OK ? (ppr.Value.ToWCS()) : (p1.Move(10000, 0, 0));
    // This moves p1 to the origin and then rotates about the origin back by the angle from p1 to
    // p2, so the direction from p1 to p2 lies along +X.
    var ret = Matrix3d.Displacement(-p1.GetAsVector()).
        PreMultiplyBy(Matrix3d.Rotation(-p1.GetAngleTo(p2),
        Vector3d.ZAxis, Point3d.Origin));
    return ret;
  }

  /// <summary>
  /// A null level list is replaced by an empty one, so the sort and the bindings also run when
  /// there are no levels.
  /// </summary>
  public static void LoadPipeAndLine(this ConstructionInfos bdi)
  {
    if (MyCommands.MS.Levels == null) MyCommands.MS.Levels = new List<NamedLine>();

    bdi.PALW = new List<PipeAndLineWPF>();
    // Highest elevation comes first, so Toc numbers the rows from 1 and only the last row, the
    // lowest level, gets an enabled elevation label.
    MyCommands.MS.Levels = MyCommands.MS.Levels.OrderBy(x => -x.Elevation).ToList();
    foreach (var x in MyCommands.MS.Levels)
    {
      var wx = new PipeAndLineWPF(x);
      bdi.PALW.Add(wx);
      wx.Toc = bdi.PALW.Count.ToString();
      if (MyCommands.MS.Levels.IndexOf(x) == MyCommands.MS.Levels.Count - 1) wx.lbElevation.IsEnabled = true;
    }
    PipeAndLineWPF.Freeze = true;
    bdi.stPALS.ItemsSource = bdi.PALW;
    PipeAndLineWPF.Freeze = false;

    // All three base-level combo boxes get the same level names, and UpdateValue follows each new
    // source.
    MyCommands.prc.BBaseLevel.CBList.ItemsSource = MyCommands.MS.Levels.Select(x => new BaseObject.SelectableObject<string>(x.Name));
    MyCommands.prc.BBaseLevel.UpdateValue();
    MyCommands.prc.CBaseLevel.CBList.ItemsSource = MyCommands.MS.Levels.Select(x => new BaseObject.SelectableObject<string>(x.Name));
    MyCommands.prc.CBaseLevel.UpdateValue();
    MyCommands.prcq.BaseLevel.CBList.ItemsSource = MyCommands.MS.Levels.Select(x => new BaseObject.SelectableObject<string>(x.Name));
    MyCommands.prcq.BaseLevel.UpdateValue();

  }

  /// <summary>
  /// Copies the first picked curve's color and layer into br.Layer and the first text's into
  /// br.LayerText. With no text, LayerText gets a default lhColor.
  /// </summary>
  public static void ChonNetTimLinestyle(this BeamRecognize br)
  {
    EDs.WriteLine("\nChọn nét Dầm và Text liên quan");
    var ed = Curs.Editor;
    var ids = ed.Select(0, "*LINE,ARC,REGION,CIRCLE,*TEXT");
    // Reprompts while more than 20 objects are picked, and an empty pick exits without changes.
    while (ids.Count > 20)
    {
      MSG.Show("Vui lòng chọn dưới 2 đối tượng mẫu!");
      ids = ed.Select(0, "*LINE,ARC,REGION,CIRCLE,*TEXT");
    }
    if (ids.Count < 1) return;

    using (var tr = Curs.Start())
    {
      var dbs = ids.ToDBS<Entity>(tr);
      ("ChonNetTimLinestyle: ids/dbs=" + ids.Count + "/" + dbs.Count).Princ();
      var cv = dbs.FirstOrDefault<Curve>();
      if (cv == null)
      {
        var ml = dbs.FirstOrDefault<Mline>();
        // When no curve was picked, the first curve exploded from a multiline is used as the
        // sample.
        if (ml != null) cv = ml.Explode<Curve>().FirstOrDefault();
      }
      var text = dbs.FirstOrDefault<DBText>();
      if (cv != null) br.Layer.TrySetColor(new lorlaVik.AutoCad.lhColor(cv.RealColorIndex(), cv.Layer));
      br.LayerText.TrySetColor(text != null ? new lorlaVik.AutoCad.lhColor(text.RealColorIndex(), text.Layer) : new lhColor());
      tr.Commit();
    }

  }
  /// <summary>
  /// Works like ChonNetTimLinestyle, but the samples go to the column settings CLayer and
  /// CLayerText.
  /// </summary>
  public static void ChonNetCotLinestyle(this BeamRecognize br)
  {
    EDs.WriteLine("\nChọn nét Cột và Text liên quan");
    var ed = Curs.Editor;
    var ids = ed.Select(0, "*LINE,ARC,REGION,CIRCLE,*TEXT");
    while (ids.Count > 20)
    {
      MSG.Show("Vui lòng chọn dưới 2 đối tượng mẫu!");
      ids = ed.Select(0, "*LINE,ARC,REGION,CIRCLE,*TEXT");
    }
    if (ids.Count < 1) return;

    using (var tr = Curs.Start())
    {
      var dbs = ids.ToDBS<Entity>(tr);
      ("ChonNetTimLinestyle: ids/dbs=" + ids.Count + "/" + dbs.Count).Princ();
      var cv = dbs.FirstOrDefault<Curve>();
      if (cv == null)
      {
        var ml = dbs.FirstOrDefault<Mline>();
        if (ml != null) cv = ml.Explode<Curve>().FirstOrDefault();
      }
      var text = dbs.FirstOrDefault<DBText>();
      if (cv != null) br.CLayer.TrySetColor(new lorlaVik.AutoCad.lhColor(cv.RealColorIndex(), cv.Layer));
      br.CLayerText.TrySetColor(text != null ? new lorlaVik.AutoCad.lhColor(text.RealColorIndex(), text.Layer) : new lhColor());
      tr.Commit();
    }

  }

}
