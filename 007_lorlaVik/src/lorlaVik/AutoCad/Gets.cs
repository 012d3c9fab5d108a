using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

/// <summary>
/// Static prompt helpers. GetResult is shared state, so concurrent or nested commands overwrite
/// each other's last status.
/// </summary>
public static class Gets
{
   public static PromptStatus GetResult = PromptStatus.None;

   /// <summary> 마지막 에디터 호출결과 </summary>
   public static PromptStatus LastResult { get => GetResult; }

   /// <summary> 사각영역 잡기 </summary>
   public static PromptStatus GetRectangle(this Editor ed, ref Point3d p1, ref Point3d p2, string mes1 = "\nSpecify first corner", string mes2 = "\nSecond corner")
   {
      // The second corner is requested only after the first succeeds, so p2 keeps its incoming
      // value on any failure.
      PromptPointResult ppr = ed.GetPoint(new PromptPointOptions(mes1));
      PromptStatus ps = ppr.Status;
      if (ps == PromptStatus.OK)
      {
         p1 = ppr.Value;

         // The first point is passed as the corner base so the rubber-band rectangle is drawn from
         // it.
         PromptCornerOptions pco = new(mes2, p1);
         ppr = ed.GetCorner(pco);
         ps = ppr.Status;
         if (ps == PromptStatus.OK)
            p2 = ppr.Value;
      }
      // Returns the status of the last prompt that ran: the first on failure, otherwise the
      // second.
      return ps;
   }


   /// <summary>
   /// Returns a default Extents3d when either prompt fails. Callers can test the result with
   /// HasValue.
   /// </summary>
   public static Extents3d GetRectangle(this Editor ed, string mes1 = "\nSpecify first corner", string mes2 = "\nSecond corner")
   {
      Point3d p1 = new(), p2 = new();
      if (ed.GetRectangle(ref p1, ref p2, mes1, mes2) != PromptStatus.OK)
         return new();

      // The extents start from p1 and then take p2, so the min and max come out ordered whichever
      // way the user dragged.
      Extents3d ext = new(p1, p1);
      ext.AddPoint(p2);
      return ext;
   }
   /// <summary>
   /// Returns true unless the X, Y and Z of MinPoint, MaxPoint.X and MaxPoint.Z all match within
   /// tol and the Y span is also close to that value. In effect it flags extents where everything
   /// collapses to a single value, such as the default all-zero result.
   /// </summary>
   public static bool HasValue(this Extents3d ext, double tol = 0.00001) => !(ext.MinPoint.X.Equal2(ext.MinPoint.Y, tol) &&
         ext.MinPoint.X.Equal2(ext.MinPoint.Z, tol) && ext.MinPoint.X.Equal2(ext.MaxPoint.X, tol) &&
         ext.MinPoint.X.Equal2(ext.MaxPoint.Z, tol) &&
         ((ext.MinPoint.Y - ext.MaxPoint.Y).Abs()).InTolerance(ext.MinPoint.X, tol));

   public static string GetAttribute(bool vie = false)
   {
      string str1 = string.Empty;
      // Prompts again while ExtractValue returns true for the entry, and stops at the first entry
      // for which it returns false.
      do
      {
         str1 = cv.StringInput("속성이름 :", "ATT1", vie: vie);
         if (!AutocadHelper.ExtractValue(str1))
            break;
      } while (true);
      return str1;
   }

   public static string GetText(string message, string reject) => Convert.ToString(cv.StringInput(message, "기준문자:", reject));
   public static string GetText(bool vie = false) => cv.StringInput(kword: "기준문자:", vie: vie);
   public static string GetBlock(bool vie = false)
   {
      string block = string.Empty;
      // Same prompt loop as GetAttribute, applied to a block name.
      while (true)
      {
         block = cv.StringInput("블록이름:", "BLOCK1", vie: vie);
         if (!AutocadHelper.ExtractValue(block))
            break;
      }
      return block;
   }

   /// <summary> LWPOLYLINE과 HATCH, solid를 선택 </summary>
   public static DBObjectCollection PolylineAndHatch(bool vie = false)
   {
      DBObjectCollection o = [];
      ObjectId[] ids = AutocadHelper.SelectPolyHatch (vie);
      foreach (var i in ids)
         if (i.IsOk()) o.Add(i.Go<Entity>()) ;

      return o;
   }

   /// <summary> 다중 레이어명을 입력받기 </summary>
   public static List<string> GetMultiLayerName(bool vie, string kpath, string kname)
   {
      // The previous entry is read from the registry as the default, and it is written back only
      // when Exists accepts the new input.
      string input = cv.ReadRegStr(kpath, kname, "");
      string multiLayerName = cv.StringInput("다중 레이어명:", input, vie: vie);
      if (AutocadHelper.Exists(multiLayerName))
      {
         // A comma-separated entry becomes one name per item. Other input is returned as a
         // single-item list and is not remembered.
         List<string> list = [.. multiLayerName.Split(',')];
         cv.WriteRegStr(kpath, kname, multiLayerName);
         return list;
      }
      else
         return [multiLayerName];
   }
   public static string GetLayerName(bool vie = false)
   {
      // If the name does not resolve to a valid id, the prompt repeats by recursion until a valid
      // name or empty input is given. Empty input returns "".
      string input = cv.ReadReg("LayerName", "WA");
      string str = cv.StringInput("층명:", input, vie: vie);
      if (str.IsOk())
      {
         var aa = str.GetObjectId();
         if (aa.IsOk())
            cv.WriteReg("LayerName", aa.Go<LayerTableRecord>().Name, "WA");
         else
            return GetLayerName(vie);
         return str;
      }
      return "";
   }

   public static string GetLineWeight(bool vie = false)
   {
      // The second IsOk check tests the same unchanged string as the first, so the recursive
      // branch below it cannot be reached.
      string input = cv.ReadReg("LineWeight", "WA");
      string str = cv.StringInput("선굵기 :", input, vie: vie);
      if (str.IsOk())
      {
         cv.Semi(".:", false, vie);
         if (str.IsOk())
         {
            cv.WriteReg("LineWeight", str, "WA");
            cv.Semi(".:", vie: vie);
            return str;
         }
         else
         {
            return Gets.GetLineWeight(vie);
         }
      }
      return string.Empty;
   }


   public static double GetTextHeight(bool vie)
   {
      string input = cv.ReadReg("TextHeight", "WA");
      string str = cv.StringInput("문자 높이 :", input, vie: vie);
      if (str.IsOk())
      {
         // The value read from DoubleInput is the height that is returned. A value at or below
         // 1e-6 makes the prompt start over.
         var o = cv.DoubleInput("문자크기 :", 0.05, false, vie);
         if (o <= 1e-6) return GetTextHeight(vie);
         cv.WriteReg("TextHeight", str, "WA");
         cv.Semi(".:", vie: vie);
         return o;
      }
      // The fallback 0.05 matches the default passed to DoubleInput.
      return 0.05;
   }


   /// <summary>
   /// Opens every entity for read, so this must run inside a transaction. Only entities on layers
   /// that are on are kept.
   /// </summary>
   public static ObjectIdCollection RejectOnOffLayer(this List<ObjectId> ids) => ids.Where(i => i.Go<Entity>(OpenMode.ForRead).Layer.GetLayerOn()).ToCollection();

   public static ObjectIdCollection RejectOnOffLayer(this ObjectIdCollection ids) => ids.Where<Entity>(i => i.Layer.GetLayerOn()).ToCollection();

   public static ObjectIdCollection SelectBlocks(List<string> blks, SelectionFilter sf = null, bool ejectOffLayer = true)
   {
      // Each name is normalised in place, so the caller's list is modified.
      int count = blks.Count;
      for (int index = 0; index < count; ++index)
         blks[index] = ms.ExtractValue(blks[index]);
      ObjectId blockId;
      // Starts from the full SelectAll result. If the editor had a pickfirst set, SelectAll may be
      // limited to it.
      ObjectIdCollection ids = cl.Editor.SelectAll().GetObjectIds();
      // When the command line is active, one of three branches is chosen by list size: under 10,
      // under 20, or more.
      if (cl.CmdLineActive)
      {
         if (blks.Count < 10)
         {
            foreach (string blkname in blks)
            {
               if (AutocadHelper.BlkRefNameToObjectId(blkname, out blockId))
               {
                  // The list is copied with ToList before removal so the collection being
                  // enumerated is not changed during the loop.
                  foreach (var cx in ids.ToList().Where(i => i.Go<Entity>() is BlockReference br && br.BlockTableRecord == blockId))
                     ids.Remove(cx);
               }
            }
         }
         else if (blks.Count() < 20)
         {
            if (AutocadHelper.HasEntity(sf))
            {
               var os = AutocadHelper.SelectAll(sf);
               foreach(var o in os.GetObjects())
                  foreach(var cx in ids.GetObjects())
                     if(o.GetType() != cx.GetType()) ids.Remove(o.ObjectId);
            }
            else
            {
               AutocadHelper.ShowMessage("선택한 요소가 없습니다. 작업을 취소합니다.");
               return [];
            }
         }
         else
         {
            foreach (string blkname in blks)
            {
               if (AutocadHelper.BlkRefNameToObjectId(blkname, out blockId))
               {
                  // ToArray takes a snapshot so removing ids inside the loop stays valid.
                  foreach (ObjectId id in ids.ToArray())
                  {
                     DBObject dbObject = id.Go<DBObject>();
                     if (!(dbObject is BlockReference) || (((BlockReference)dbObject).BlockTableRecord == blockId))
                        ids.Remove(id);
                  }
               }
            }
         }
         return ejectOffLayer ? ids.RejectOnOffLayer() : ids;
      }

      // When the command line is not active, only block references are kept. They are filtered by
      // sf or by name, depending on the inputs.
      ObjectId[] array;
      if (blks.Count == 0)
      {
         if (sf != null)
         {
            array = AutocadHelper.SelectAll(sf);
            if (0 < array.Length)
            {
               // ids is replaced only when the filter found something. Otherwise the unfiltered
               // SelectAll result falls through to the return below.
               ids.Clear();
               foreach (ObjectId id in array)
               {
                  Entity objectForRead = id.Go<Entity>();
                  if (objectForRead is BlockReference)
                     ids.Add(id);
               }
            }
         }
         else
         {
            array = ids.ToArray();
            ids.Clear();
            foreach (ObjectId id in array)
            {
               Entity objectForRead = id.Go<Entity>();
               if (objectForRead is BlockReference)
                  ids.Add(id);
            }
         }
      }
      else
      {
         array = AutocadHelper.SelectAll();
         ids.Clear();
         foreach (ObjectId id in array)
         {
            Entity objectForRead = id.Go<Entity>();
            // An id that matches several listed names is added once per match, so duplicates are
            // possible.
            foreach (string blkname in blks)
            {
               if ((objectForRead is BlockReference && AutocadHelper.BlkRefNameToObjectId(blkname, out blockId)) && ((BlockReference)objectForRead).BlockTableRecord == blockId)
                  ids.Add(id);
            }
         }
      }

      return ejectOffLayer ? ids.RejectOnOffLayer() : ids;
   }
   public static ObjectIdCollection SelectBlocks(string blkname, SelectionFilter sf = null, bool ejectOffLayer = true) => SelectBlocks(new List<string>() { blkname }, sf, ejectOffLayer);

   public static ObjectIdCollection SelectAll(SelectionFilter sf, bool ejectOffLayer = true) => AutocadHelper.SelectAll(sf, ejectOffLayer);

   /// <summary>
   /// With no types given, the whole SelectAll result is returned.
   /// </summary>
   public static ObjectIdCollection SelectOld(this Editor ed, params Type[] types)
   {
      PromptSelectionResult selection;
      if (types.Count() == 0)
      {
         selection = ed.SelectAll();
         if (selection.IsOk()) return selection.GetObjectIds();
      }
      else
      {
         // The loop runs once because the condition is false. It only scopes the step that sets
         // the pickfirst set to matching types.
         do
         {
            selection = ed.SelectAll();

            if (selection.IsOk())
               ed.SetImpliedSelection(selection.GetObjectIds().Where(obj =>(types.Contains(obj.OBJECT_TYPE))).ToArray());
         }
         while (false);

         // The implied set is read first. SelectAll is the fallback when reading it fails.
         selection = ed.SelectImplied();
         if (selection.IsOk()) return selection.GetObjectIds();

         selection = ed.SelectAll();
         if (selection.IsOk()) return selection.GetObjectIds();
      }

      return [];
   }

   public static PromptStatus Select(PromptSelectionOptions pso, SelectionFilter sf, ref ObjectIdCollection ids, ref string kw)
   {
      PromptSelectionResult psr = null;

      // The prompt-free sources are tried only when ids is empty. A non-empty ids is overwritten
      // only if a later step succeeds.
      if (!ids.IsCountOk()) psr = cl.Editor.SelectImplied();

      if (psr == null || !psr.IsOk()) psr = cl.Editor.SelectAll();

      if (psr.IsOk()) ids = psr.GetObjectIds();
      else
      {
         // An interactive prompt is shown only when neither pickfirst nor SelectAll succeeded.
         if (pso.Keywords != null) pso.Keywords.Default = "Dynamic";
         pso.AllowDuplicates = false;
         pso.AllowSubSelections = true;
         cv.Writing("Setdim Dimstyle 변수를 전체적 객체를 파악하여 정리합니다.");
         if (sf != null) psr = cl.Editor.GetSelection(pso, sf);
         else psr = cl.Editor.GetSelection(pso);
         if (psr.IsOk()) ids = psr.GetObjectIds();
      }

      // Records the status for LastResult whichever path produced it.
      GetResult = psr.Status;

      if (psr.Status == PromptStatus.Keyword) kw = psr.StringResult;

      return psr.Status;
   }

   public static PromptStatus Select(PromptSelectionOptions pso, SelectionFilter sf, ref ObjectIdCollection ids, ref string kw, bool vie)
   {
      PromptStatus ss = Select(pso, sf, ref ids, ref kw);
      cv.Semi(vie: vie);
      return ss;
   }

   /// <summary> 화면 왼쪽 아래 코너 점 </summary>
   private static Point3d ScreenCorner(double dx, double dy) =>
      cl.ScreenMode[ActiveSetting.ActiveWindow] == ActiveWindow.PaperSpace ? new Point3d(c.ScreenMinLeft() + dx, c.ScreenMinBottom() + dy, 0.0) : new Point3d(c.ScreenMinLeft() + dx, c.ScreenMinBottom() + dy, 0.0).PtPaperToModel();

   /// <summary>
   /// Pressing Enter (status None) uses the screen corner offset by dx,dy. Cancel returns an empty
   /// set.
   /// </summary>
   public static ObjectIdCollection OnScreen(bool cross, SelectionFilter sf, Point3d pt, double dx, double dy)
   {
      PromptPointOptions ppo = new("\n화면의 아래쪽 코너 점을 지정 또는 임의점의 좌표를 입력하세요:");
      ppo.AllowNone = true;
      PromptPointResult ppr = cl.Editor.GetPoint(ppo);
      if (ppr.Status == PromptStatus.Cancel)
         return [];

      // In model space the paper-space screen corner is converted to model coordinates.
      Point3d corner = ppr.Status == PromptStatus.None ? ScreenCorner(dx, dy) : ppr.Value;
      PromptSelectionResult psr;
      if (cross)
         psr = sf != null ? cl.Editor.SelectCrossingWindow(pt, corner, sf) : cl.Editor.SelectCrossingWindow(pt, corner);
      else
         psr = sf != null ? cl.Editor.SelectWindow(pt, corner, sf) : cl.Editor.SelectWindow(pt, corner);

      return psr.Status == PromptStatus.OK ? new ObjectIdCollection(psr.Value.GetObjectIds()) : [];
   }

   public static ObjectIdCollection OnScreen(bool cross = true, SelectionFilter sf = null, double dx = 0, double dy = 0)
   {
      PromptSelectionResult psr = cl.Editor.SelectAll();

      if (psr.IsOk())
         return psr.GetObjectIds();

      Point3d pt = ScreenCorner(dx, dy);
      return OnScreen(cross, sf, pt, dx, dy);
   }

   public static ObjectIdCollection OnScreen(Point3d p1, Point3d p2, bool cross = true, SelectionFilter sf = null)
   {
      // The offsets are negated absolute spans, so the default corner sits that distance left of
      // and below the screen's lower-left point.
      return OnScreen(cross, sf, p1, -Math.Abs((p2.X - p1.X)), -Math.Abs(p2.Y - p1.Y));
   }
}
