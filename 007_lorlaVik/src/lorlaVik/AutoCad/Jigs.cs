/*
 * Drives point picking with live previews and moves selected objects in AutoCAD. CopyJig draws a
 * rubber-band line, and InsertTalbeJig redraws a table that follows the cursor. The static Jigs
 * class prompts for table insertion points and runs a Grip drag to translate ObjectIds or
 * DBObjects. JigTables builds the table objects, and JigUtilities copies PromptPointOptions into
 * jig prompt options. The static Jigs.UCS matrix is shared state; CreateFieldsTable applies it to
 * each table it builds.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

/// <summary>
/// Draws a line from basePoint to the cursor. basePoint is never assigned here, so the caller must
/// set it before dragging.
/// </summary>
public class CopyJig : DrawJig
{
   public Point3d basePoint;
   public Point3d dragPoint;

   protected override bool WorldDraw(Autodesk.AutoCAD.GraphicsInterface.WorldDraw draw)
   {
      draw.Geometry.WorldLine(basePoint, dragPoint);
      return true;
   }

   protected override SamplerStatus Sampler(JigPrompts prompts)
   {
      JigPromptPointOptions JigOptions = new("\n Pick Base Point ", string.Empty);
      PromptPointResult res = prompts.AcquirePoint(JigOptions);
      // Cancel ends the drag. A point equal to the previous one returns NoChange so the preview is
      // not redrawn needlessly.
      if (res.Status == PromptStatus.Cancel) return SamplerStatus.Cancel;
      if (dragPoint == res.Value) return SamplerStatus.NoChange;

      dragPoint = res.Value;

      return SamplerStatus.OK;
   }
}

/// <summary>
/// WorldDraw draws whatever jigdbs holds, so JigTable and jigdbs must both be assigned before
/// dragging starts.
/// </summary>
public class InsertTalbeJig : DrawJig
{
   public Point3d DragPoint;
   public Table JigTable;
   public DBObjectCollection jigdbs;

   protected override bool WorldDraw(Autodesk.AutoCAD.GraphicsInterface.WorldDraw draw)
   {
      foreach (DBObject o in jigdbs) draw.Geometry.Draw(o);
      return true;
   }

   protected override SamplerStatus Sampler(JigPrompts prompts)
   {
      // Accept3dCoordinates lets a Z value be typed, and NullResponseAccepted lets Enter end the
      // prompt instead of being rejected.
      JigPromptPointOptions JigOptions = new("\n Pick Base Point ",string.Empty)
      {
         UserInputControls = (UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted | UserInputControls.NoZeroResponseAccepted | UserInputControls.NoNegativeResponseAccepted)
      };
      PromptPointResult res = prompts.AcquirePoint(JigOptions);
      if (res.Status == PromptStatus.Cancel) return SamplerStatus.Cancel;
      if (DragPoint == res.Value) return SamplerStatus.NoChange;

      DragPoint = res.Value;

      // The preview list is rebuilt from JigTable on each change, after the table is moved to
      // DragPoint.
      JigTable.Position = DragPoint;
      jigdbs.Clear();
      jigdbs.Add(JigTable.WToD());

      return SamplerStatus.OK;
   }
}

/// <summary>
/// 지그로 커서 따라오게 하기
/// </summary>
public static class Jigs
{
   /// <summary> UCS 변환행렬 </summary>
   public static Matrix3d UCS = Matrix3d.Identity;

   #region Text, MText, MLeader

   /// <summary>
   /// Shows a keyword prompt first. An empty keyword goes straight to the table jig with contents,
   /// header, stt and textsize, and that jig's status is returned. Any other keyword is turned into
   /// a new sort value, the view is zoomed, and Keyword is returned so the caller can prompt again.
   /// </summary>
   public static PromptStatus InsertTableGetPoint(PromptPointOptions ppo, string contents, ref string retcontents, string header, ref int sort, ref string kw, double textsize, bool stt = true)
   {
      // The focused view is captured before any prompting, so the later zoom uses the extents as
      // they were on entry.
      var aaas = cl.Editor.FocusedView;

      if (ppo.Message.IsOk()) ppo.Message += ")";
      // sort is shown one-based; the sort value itself stays as passed.
      kw = ppo.GetKeyword(ppo.Message + "또는 " + nameof(sort) + "을 입력하세요: ", sort + 1);
      if (kw == string.Empty)
      {
         return ppo.ToJPPO().InsertTableWithJigging(new(contents, header, stt, textsize), ref sort, ref retcontents);
      }

      sort = kw.ClientTableKeyword(sort);
      CadDataExtensions.ZoomWindow(aaas.Extents.MinPoint, aaas.Extents.MaxPoint);
      return PromptStatus.Keyword;
   }

   /// <summary>
   /// JigJob bundles the options, header and title. The jig works on that job, and the chosen
   /// keyword is read back from job.kw afterwards.
   /// </summary>
   public static PromptStatus InsertTableGetPoint(PromptPointOptions ppo, string contents, string header, string title, ref string kw, string KeyPath, bool stt = true)
   {
      JigJob job = new(ppo, header, title);
      if (!ppo.Message.IsOk()) ppo.Message = "\n" + job.title;
      // AllowNone is forced off, so ToJPPO does not add NullResponseAccepted and Enter cannot end
      // the prompt.
      ppo.AllowNone = false;
      var aa = ppo.ToJPPO().InsertTableWithJigging(job, contents, KeyPath);
      kw = job.kw;
      return aa;
   }

   /// <summary>
   /// Same flow as the overload above, but the table is built through InsertRealTableWithJigging.
   /// </summary>
   public static PromptStatus InsertRealTableGetPoint(PromptPointOptions ppo, string contents, string header, string title, ref string kw, string KeyPath, bool stt = true)
   {
      JigJob job = new(ppo, header, title);
      if (!ppo.Message.IsOk()) ppo.Message = "\n" + job.title;
      ppo.AllowNone = false;
      var aa = ppo.ToJPPO().InsertRealTableWithJigging(job, contents, KeyPath);
      kw = job.kw;
      return aa;
   }

   #endregion

   #region translation

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   /// <param name="source"></param>
   /// <param name="basePoint"></param>
   /// <returns></returns>
   public static PromptStatus JigTranslation(this List<ObjectId> source, ref Point3d basePoint, string kword, ref string retkword, string mes = "")
   {
      // A message that fails IsOk is replaced by a newline, so the prompt starts on a fresh line.
      if (!mes.IsOk()) mes = "\n";

      Point3dCollection gripPoints = [];
      // Only write-enabled entities contribute grip points, so an id opened read-only adds nothing
      // to the drag handles.
      foreach (ObjectId objectId in source)
      {
         var entity = objectId.Go<Entity>();
         if (entity.IsWriteEnabled)
         {
            if (entity is MText)
            {
               // An MText contributes only its Location, read after reopening the object ForWrite.
               var aa = (objectId.Go<MText>(OpenMode.ForWrite)).Location;
               if (!gripPoints.Contains(aa)) gripPoints.Add(aa);
            }
            else
            {
               try
               {
                  Point3dCollection grp = [];
                  entity.GetGripPoints(grp, new IntegerCollection(), new IntegerCollection());
                  // Bound adds the five corners of the extents rectangle; the last corner repeats
                  // the first, and the Contains check below drops such repeats.
                  foreach (Point3d g in entity.GeometricExtents.Bound()) grp.Add(g);
                  foreach (Point3d g in grp) if (!gripPoints.Contains(g)) gripPoints.Add(g);
               }
               catch(Exception) 
               {
                  // If collecting grip points throws, only the extents outline is used.
                  Point3dCollection grp = entity.GeometricExtents.Bound();
                  foreach (Point3d g in grp) if (!gripPoints.Contains(g)) gripPoints.Add(g);
               }
            }
         }
      }

      // The copy keeps the pre-drag positions, whatever Grip does with the collection it receives.
      Point3dCollection originalGripPoints = new (gripPoints.ToArray());

      // The third argument is true only when no keyword was passed in.
      Grip jig = new(gripPoints, basePoint, !kword.HasValue(), 0.02, "matchpropertiestarget");
      if (kword.HasValue()) jig.kword = kword;
      jig.mes = mes;
      PromptResult promptResult = cl.Editor.Drag(jig);
      // The keyword and the new basePoint are handed back through the ref parameters whatever the
      // drag status was, including on cancel.
      retkword = jig.kword;

      Vector3d offset = jig.dragPoint - basePoint;
      basePoint = jig.dragPoint;

      PromptStatus status;
      if (promptResult.Status == PromptStatus.OK)
      {
         // On OK the ids are moved by the vector from the last original grip point to the jig's
         // last grip point. For example, if (10,0,0) ends at (15,5,0), every object moves by
         // (5,5,0). Move supplies the returned status.
         status = source.ToCollection().Move(originalGripPoints.Last(), jig.GripPointAt(jig.GripPointCount - 1));
      }
      else
      {
         // Any other status is passed through, and the objects are not moved.
         status = promptResult.Status;
      }
      return status;
   }

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   public static PromptStatus JigTranslation(this ObjectIdCollection source, ref Point3d basePoint, string kword, ref string retkword, string mes = "") => source.ToList().JigTranslation(ref basePoint, kword, ref retkword, mes);

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   public static PromptStatus JigTranslation(this List<ObjectId> source, ref Point3d basePoint, string mes = "")
   {
      string kw = "";
      // The same empty local serves as both kword and retkword.
      return source.JigTranslation(ref basePoint, kw, ref kw, mes);
   }

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   public static PromptStatus JigTranslation(this DBObjectCollection source, ref Point3d basePoint, PromptPointOptions ppo, ref string retkword)
   {
      // Grip points are only the five-point outline of the whole collection's combined extents.
      Point3dCollection gripPoints = [.. source.GetExtents().Bound()];

      Point3dCollection originalGripPoints = new(gripPoints.ToArray());

      Grip jig = new(gripPoints, basePoint, false, 0.02, "matchpropertiestarget");
      jig.kword = retkword;
      jig.mes = ppo.Message;
      var h = ppo.GetKeyword();
      // A keyword taken from ppo replaces the one passed in through retkword.
      if (h.IsOk()) jig.kword = h;

      PromptResult promptResult = cl.Editor.Drag(jig);
      retkword = jig.kword;

      Vector3d offset = jig.dragPoint - basePoint;
      basePoint = jig.dragPoint;

      // The in-memory objects are displaced by offset whatever the drag status; on OK they are
      // also moved through their ObjectIds below.
      source.Move(offset);
      PromptStatus status;
      if (promptResult.Status == PromptStatus.OK)
      {
         status = source.GetObjectIds().ToCollection().Move(originalGripPoints.Last(), jig.GripPointAt(jig.GripPointCount - 1));
      }
      else
      {
         status = promptResult.Status;
      }
      return status;
   }

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   public static PromptStatus JigTranslation(this DBObjectCollection source, Point3d basePoint, ref Point3d retPoint, string mes = "")
   {
      Point3dCollection gripPoints = [.. source.GetExtents().Bound()];

      Point3dCollection originalGripPoints = new(gripPoints.ToArray());

      // No drag is run here. dragPoint is preset from retPoint, so offset is retPoint minus
      // basePoint, and the move below always runs and supplies the status.
      Grip jig = new(gripPoints, basePoint, false, 0.02, "matchpropertiestarget")
      {
         dragPoint = retPoint,
         kword = "",
         mes = mes,
      };

      Vector3d offset = jig.dragPoint - basePoint;
      retPoint = jig.dragPoint;

      source.Move(offset);
      PromptStatus status;

      status = source.GetObjectIds().ToCollection().Move(originalGripPoints.Last(), jig.GripPointAt(jig.GripPointCount - 1));

      return status;
   }

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   public static PromptStatus JigTranslation(this DBObjectCollection source, ref Point3d basePoint, string kword, ref string retkword, string mes = "")
   {
      Point3dCollection gripPoints = [.. source.GetExtents().Bound()];

      Point3dCollection originalGripPoints = new(gripPoints.ToArray());

      Grip jig = new(gripPoints, basePoint, false, 0.02, "matchpropertiestarget")
      {
         kword = kword,
      };

      jig.mes = mes;

      PromptResult promptResult = cl.Editor.Drag(jig);
      retkword = jig.kword;

      Vector3d offset = jig.dragPoint - basePoint;
      basePoint = jig.dragPoint;

      source.Move(offset);
      PromptStatus status;
      if (promptResult.Status == PromptStatus.OK)
      {
         status = source.GetObjectIds().ToCollection().Move(originalGripPoints.Last(), jig.GripPointAt(jig.GripPointCount - 1));
      }
      else
      {
         status = promptResult.Status;
      }
      return status;
   }

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   public static PromptStatus JigTranslationWithoutBasePoint(this DBObjectCollection source, ref Point3d basePoint, string mes = "")
   {
      Point3dCollection gripPoints = [];
      foreach (DBObject dbObject in source)
      {
         // Block references add no grip points. Each other object must have Bounds, or reading
         // Value throws InvalidOperationException.
         if (!(dbObject is BlockReference))
            foreach (Point3d p in dbObject.Bounds.Value.Bound()) gripPoints.Add(p);
      }

      Point3dCollection originalGripPoints = new(gripPoints.ToArray());

      Grip jig = new(gripPoints, basePoint, false, 0.02, "matchpropertiestarget");
      string kword = "";
      jig.kword = kword;
      jig.mes = mes;

      PromptResult promptResult = cl.Editor.Drag(jig);
      kword = jig.kword;

      Vector3d offset = jig.dragPoint - basePoint;
      basePoint = jig.dragPoint;

      source.Move(offset);
      PromptStatus status;
      if (promptResult.Status == PromptStatus.OK)
      {
         // With no grip points, for example when every object is a block reference, the ids move
         // from the original base to the dragged point. For example, a base at (0,0,0) dragged to
         // (3,4,0) gives offset (3,4,0), and the move runs from (0,0,0) to (3,4,0).
         status = originalGripPoints.Count == 0
            ? source.GetObjectIds().ToCollection().Move(basePoint - offset, basePoint)
            : source.GetObjectIds().ToCollection().Move(originalGripPoints.Last(), jig.GripPointAt(jig.GripPointCount - 1));
      }
      else
      {
         status = promptResult.Status;
      }
      return status;
   }

   /// <summary>
   /// Jig를 이용한 객체 이동
   /// </summary>
   public static PromptStatus JigTranslationWithoutBasePoint(this DBObjectCollection source, ref Point3d basePoint, string kword, ref string retkword, string mes = "")
   {
      Point3dCollection gripPoints = [];
      foreach (DBObject dbObject in source)
      {
         if (!(dbObject is BlockReference))
            foreach (Point3d p in dbObject.Bounds.Value.Bound()) gripPoints.Add(p);
      }

      Point3dCollection originalGripPoints = new(gripPoints.ToArray());

      Grip jig = new(gripPoints, basePoint, false, 0.02, "matchpropertiestarget")
      {
         kword = kword
      };

      jig.mes = mes;

      PromptResult promptResult = cl.Editor.Drag(jig);
      // Unlike the overload above, the chosen keyword is returned through retkword.
      retkword = jig.kword;

      Vector3d offset = jig.dragPoint - basePoint;
      basePoint = jig.dragPoint;

      source.Move(offset);
      PromptStatus status;
      if (promptResult.Status == PromptStatus.OK)
      {
         status = originalGripPoints.Count == 0
            ? source.GetObjectIds().ToCollection().Move(basePoint - offset, basePoint)
            : source.GetObjectIds().ToCollection().Move(originalGripPoints.Last(), jig.GripPointAt(jig.GripPointCount - 1));
      }
      else
      {
         status = promptResult.Status;
      }
      return status;
   }
   #endregion

}

public class JigTables
{
   /// <summary>
   /// contents is split on backslashes into rows and each row on commas into cells. For example,
   /// "A,B\C,D" fills row 0 with A and B and row 1 with C and D. Each cell is centred, and each
   /// column that receives a cell is 3 units wide.
   /// </summary>
   public static Table CreateRealTable(Point3d pt, string contents, string header, string title, string keypath, bool stt = true)
   {
      int sort = 1;
      var table = cv.CAD.FieldsTable(null, header, sort);
      string[] strs = contents.Split('\\');
      for (int index = 0; index < strs.Length; ++index)
      {
         if (index > 0)
         {
            // Every row after the first is inserted at its own index with height 0.5, so the table
            // grows one row for each backslash-separated chunk.
            table.InsertRows(index, 0.5, 1);
         }
         string[] strArray = strs[index].Split(',');
         for (int columnIndex = 0; columnIndex < strArray.Length; ++columnIndex)
         {
            table.Columns[columnIndex].Width = 3.0;
            table.SetCellValueFromText(index, columnIndex, strArray[columnIndex]);
            table.SetCellAlignment(index, columnIndex, CellAlignment.MiddleCenter);
         }
      }
      table.Columns[0].Width = string.IsNullOrEmpty(header) ? 1.5 : 3.0;
      table.Columns[0].Width = 3;
      table.SetScale(1);
      table.SetAlignment(CellAlignment.BottomCenter);
      // The table is positioned at pt only after its scale and alignment are set.
      table.Position = pt;
      return table;
   }

   public static DBObjectCollection CreateTable(Point3d pt, string contents, string header, string title, string keypath, bool stt = true, Database dtb = null)
   {
      int sort = 0;
      string retcontents;
      // Calls the Point3d CreateTable extension with sort 0 and discards the contents it returns.
      return pt.CreateTable(contents, out retcontents, header, sort, stt: stt);
   }

   public static DBObjectCollection CreateTable(Point3d pt, string contents, ref string retcontents, string header, int sort = 1, double textsize = 1, bool stt = true)
   {
      // Builds the table from header, sort and textsize alone and returns it converted by WToD.
      var table = cv.CAD.FieldsTable(null, header, sort, textsize);
      return table.WToD();
   }

   public static DBObjectCollection CreateFieldsTable(Transaction tr, Point3d pt,string contents, string header, double textsize = 1)
   {
      // A header containing "구간" is handed to the string CreateFieldsTable extension; the UCS
      // transform below is then not applied.
      if (header.ToUpper().Contains("구간")) return contents.CreateFieldsTable(header, textsize);
      var ss = contents.CreateTable(tr, header, textsize);
      // The shared Jigs.UCS matrix is applied to the created entity before conversion, so it must
      // hold the intended transform at call time.
      ss.GetObject<Entity>().TransformBy(Jigs.UCS);
      return ss.WToD();
   }
}

/// <summary>
/// Each converter copies the message, base point, UseBasePoint flag and keywords from a
/// PromptPointOptions, and always sets Accept3dCoordinates. AllowNone is the only other setting
/// carried over.
/// </summary>
public static class JigUtilities
{
   public static JigPromptDistanceOptions ToJPDO(this PromptPointOptions ppo)
   {
      JigPromptDistanceOptions jppo = new(ppo.Message);
      jppo.UserInputControls = UserInputControls.Accept3dCoordinates;
      jppo.BasePoint = ppo.BasePoint;
      jppo.UseBasePoint = ppo.UseBasePoint;
      // Each keyword keeps its global, local and display names and its visibility and enabled
      // flags.
      foreach (Keyword k in ppo.Keywords) jppo.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName, k.Visible, k.Enabled);
      jppo.Message = ppo.Message;
      // The flag is OR-ed in, so Accept3dCoordinates stays set and Enter is also accepted.
      if (ppo.AllowNone) jppo.UserInputControls |= UserInputControls.NullResponseAccepted;
      return jppo;
   }

   public static JigPromptAngleOptions ToJPAO(this PromptPointOptions ppo)
   {
      JigPromptAngleOptions jppo = new(ppo.Message);
      jppo.UserInputControls = UserInputControls.Accept3dCoordinates;
      jppo.BasePoint = ppo.BasePoint;
      jppo.UseBasePoint = ppo.UseBasePoint;
      foreach (Keyword k in ppo.Keywords) jppo.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName, k.Visible, k.Enabled);
      jppo.Message = ppo.Message;
      if (ppo.AllowNone) jppo.UserInputControls |= UserInputControls.NullResponseAccepted;
      return jppo;
   }

   public static JigPromptPointOptions ToJPPO(this PromptPointOptions ppo)
   {
      JigPromptPointOptions jppo = new(ppo.Message);
      jppo.UserInputControls = UserInputControls.Accept3dCoordinates;
      jppo.BasePoint = ppo.BasePoint;
      jppo.UseBasePoint = ppo.UseBasePoint;
      foreach (Keyword k in ppo.Keywords) jppo.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName, k.Visible, k.Enabled);
      jppo.Message = ppo.Message;
      if (ppo.AllowNone) jppo.UserInputControls |= UserInputControls.NullResponseAccepted;
      return jppo;
   }
}
