using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

public static class ObjectIdExtensions
{
   #region conversion

   /// <summary> 콤마(,)로 구분된 ObjectId을 리스트로 만들기 </summary>
   public static List<ObjectId> GetObjectIdCollection(this string strs, Database _db = null) => strs.GetCollection();

   /// <summary> 스트링으로 objectid를 구하기 </summary>
   public static ObjectId GetObjectId(this string str, Database _db = null) => 
      !long.TryParse(str, System.Globalization.NumberStyles.HexNumber, null, out long num) ? ObjectId.Null : _db is not null ? _db.GetObjectId(false, new Handle(num), 0) : new ObjectId(new IntPtr(num));
   #endregion

   #region select

   /// <summary> 유효한 ObjectId의 객체를 열어 각각 변환 </summary>
   public static List<TResult> Select<TSource, TResult>(this IEnumerable<ObjectId> source, Func<TSource, TResult> selector, OpenMode om = OpenMode.ForRead) where TSource : DBObject 
      => source.Where(i => i.IsOk()).Select(i => selector.Invoke(i.Go<TSource>(om))).ToList();
   /// <summary> 유효한 ObjectId의 객체를 열어 각각 변환 </summary>
   public static List<TResult> Select<TSource, TResult>(this List<ObjectId> source, Func<TSource, TResult> selector, OpenMode om = OpenMode.ForRead) where TSource : DBObject 
      => source.Where(i => i.IsOk()).Select(i => selector.Invoke(i.Go<TSource>(om))).ToList();
   /// <summary> 조건을 만족하는 객체만 골라 각각 변환 </summary>
   public static List<TResult> Select<TSource, TResult>(this IEnumerable<ObjectId> source, Func<TSource, bool> predicate, Func<TSource, TResult> selector, OpenMode om = OpenMode.ForRead) where TSource : DBObject 
      => source.Where(i => i.IsOk()).Select(i => i.Go<TSource>(om)).Where(predicate).Select(selector).ToList();
   /// <summary> 조건을 만족하는 객체만 골라 각각 변환 </summary>
   public static List<TResult> Select<TSource, TResult>(this List<ObjectId> source, Func<TSource, bool> predicate, Func<TSource, TResult> selector, OpenMode om = OpenMode.ForRead) where TSource : DBObject 
      => source.Where(i => i.IsOk()).Select(i => i.Go<TSource>(om)).Where(predicate).Select(selector).ToList();

   /// <summary> 조건을 만족하는 객체의 ObjectId만 추리기 </summary>
   public static List<ObjectId> Where<T>(this List<ObjectId> ids, Func<T, bool> predicate = null) where T : Entity
   {
      // Without a predicate this is an exact type match, so subclasses of T are excluded.
      if (predicate == null) return [.. ids.Where(i => i.OBJECT_TYPE == typeof(T))];
      // Opens every id as T, so each must be of that type, and a transaction is needed.
      return [.. ids.Select(i => i.Go<T>()).Where(predicate).ToList().ToIDs()];
   }

   /// <summary> 조건을 만족하는 객체의 ObjectId만 추리기 </summary>
   public static List<ObjectId> Where<T>(this ObjectIdCollection ids, Func<T, bool> predicate) where T : Entity => ids.ToList().Where(predicate);

   public static ObjectId EntLast(this Editor ed)
   {
      Point3d point3d = (Point3d)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LASTPOINT");
      // Window selection around LASTPOINT, returning the last id found or Null when nothing is
      // hit.
      PromptSelectionResult promptSelectionResult = ed.SelectCrossingWindow(point3d.PsW(), point3d.PsK());
      return !promptSelectionResult.IsError && promptSelectionResult.GetCount() > 0 ? promptSelectionResult.LastOrDefault<ObjectId>() : new();
   }

   public static ObjectId EntLast()
   {
      Point3d point3d = (Point3d)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LASTPOINT");
      PromptSelectionResult promptSelectionResult = cl.Editor.SelectCrossingWindow(point3d.PsW(), point3d.PsK());
      return !promptSelectionResult.IsError && 0 < promptSelectionResult.GetCount() ? promptSelectionResult.LastOrDefault<ObjectId>() : new();
   }

   #endregion

   #region mirror

   public static List<ObjectId> Mirror(this List<ObjectId> ids, Point3d p1, Point3d p2) =>
      [.. CadDataExtensions.MirrorToIDs(ids.ToList<ObjectId>(), p1, p2)];

   public static List<ObjectId> Mirror(this ObjectId ids, Point3d p1, Point3d p2)
   {
      return [.. CadDataExtensions.MirrorToIDs([ids], p1, p2)];
   }
   #endregion

   #region copyMove

   public static List<ObjectId> CopyMove(this List<ObjectId> ids, Vector3d v)
   {
      return [.. CadDataExtensions.CopyMoveEntityToIDs(ids, v)];
   }

   public static List<ObjectId> CopyMove(this List<ObjectId> ids, double x = 0, double y = 0, double z = 0)
   {
      return ids.CopyMove(new Vector3d(x, y, z));
   }

   public static ObjectIdCollection CopyMove(this ObjectIdCollection ids, double x = 0, double y = 0, double z = 0) => 
      ids.CopyMove(new Vector3d(x, y, z));
   public static ObjectIdCollection CopyMove(this ObjectIdCollection ids, Vector3d v3d) => ids.ToList().CopyMove(v3d).ToCollection();
   #endregion

   #region IdCollection

   /// <summary> 변형행렬을 이용하여 원본ID에서 하나씩 만들기 </summary>
   /// <param name="ids"> 원본 ObjectId</param>
   /// <param name="m3d"> 행렬 변환</param>
   /// <returns> 원본ID를 복사한 ObjectId </returns>
   public static ObjectIdCollection Duplicate(this ObjectIdCollection ids, Matrix3d m3d) => [.. CadDataExtensions.CopyEntityToIDs(ids.ToIDs(), m3d)];

   /// <summary> 복사하기 </summary>
   public static ObjectIdCollection Duplicate(this ObjectId ids, Matrix3d m3d) => ids.Go<DBObject>().CloneEx<DBObject>(m3d).Go<Entity>().ObjectId.ToCollection();

   /// <summary> ObjectId 컬렉션에서 여러개의 ObjectId 컬렉션을 제외하기 </summary>
   public static ObjectIdCollection Remove(this ObjectIdCollection ids, params ObjectIdCollection[] thatids)
   {
      var ids1 = ids.ToList();
      foreach(var id in thatids) ids1.RemoveAll(i => id.Contains(i));
      return ids1.ToCollection();
   }

   /// <summary> 기하학적 전달 </summary>
   /// <param name="ids"> 원본 ObjectId</param>
   /// <param name="m3d">  행렬 변환</param>
   public static void TransformBy(this ObjectIdCollection ids, Matrix3d m3d)
   {
      foreach (ObjectId id in ids) id.Go<Entity>(OpenMode.ForWrite).TransformBy(m3d);
   }
   #endregion

   #region adds

   public static void AddIfs(this List<ObjectId> ids, params ObjectId[] thatiss)
   {
      // 추가 대상 요소가 없으므로 종료
      if (!(thatiss.IsCountOk())) return;
      foreach (ObjectId id in thatiss)
         if (!ids.Contains(id)) ids.Add(id);
   }

   public static void AddIfs(this List<ObjectId> ids, IEnumerable<ObjectId> thatiss)
   {
      // 추가 대상 요소가 없으므로 종료
      if (!(thatiss.IsCountOk())) return;
      foreach (ObjectId id in thatiss)
         if (!ids.Contains(id)) ids.Add(id);
   }

   public static void AddIfs(this ObjectIdCollection ids, IEnumerable<ObjectId> id2)
   {
      // 추가 대상 요소가 없으므로 종료
      if (!(id2.IsCountOk())) return;
      foreach (var id in id2)
         if (!ids.Contains(id)) ids.Add(id);
   }

   public static void AddIfs(this ObjectIdCollection ids, params ObjectId[] id2)
   {
      // 추가 대상 요소가 없으므로 종료
      if (!(id2.IsCountOk())) return;
      foreach (var id in id2)
         if (!ids.Contains(id)) ids.Add(id);
   }

   public static void AddIfs(this ObjectIdCollection ids, ObjectId id)
   {
      if (!id.IsOk()) return;
      if (ids.Contains(id)) return;
      ids.Add(id);
   }
   /// <summary> 개체 ID를 그룹에 추가 </summary>
   public static void AddToGroup(this ObjectId id, ObjectId grid) => ObjectExtension.AddToGroup(id, grid);
   #endregion

   #region 중간


   /// <summary> 컬렉션의 마지막 ObjectId </summary>
   public static ObjectId Last(this ObjectIdCollection ids)
   {
      // An empty collection gives ObjectId.Null instead of throwing.
      return ids.Count <= 0 ? new ObjectId() : ids[ids.Count - 1];
   }
   /// <summary>
   /// Object in the collection I and J Swap.
   /// </summary>
   /// <param name="ids"></param>
   /// <param name="i"> 0 ~ CunntObjectId </param>
   /// <param name="j"> 0 ~ CunntObjectId </param>
   public static void Swap(this ObjectIdCollection ids, int i, int j)
   {
      if (!ids.CountOk()) return;
      // Out-of-range indices are ignored without error.
      if (i < 0 || ids.Count <= i || j < 0 || ids.Count <= j) return;
      ObjectId tempid = ids[i];
      ids[i] = ids[j];
      ids[j] = tempid;
   }
   #endregion

   #region extends


   /// <summary> Adding ObjectIDCollection </summary>
   public static void Add(this ObjectIdCollection ids, IEnumerable<ObjectId> o) => ids.AddRange(o);

   /// <summary> Adding ObjectIDCollection </summary>
   public static void Add(this List<ObjectId> ids, ObjectIdCollection o) => ids.AddRange(o);

   /// <summary> Adding ObjectIDCollection </summary>
   public static void Add(this ObjectIdCollection ids, ObjectIdCollection o) => ids.AddRange(o);

   /// <summary> ObjectID collection in order O Except Objectid in the collection </summary>
   public static ObjectIdCollection Skip(this ObjectIdCollection ids, ObjectIdCollection o)
   {
      return ids.ToList().Where(i => !o.Contains(i)).ToCollection();
   }

   /// <summary> ObjectID collection in order O Except Objectid in the collection </summary>
   public static ObjectIdCollection Skip(this ObjectIdCollection ids, ObjectId o)
   {
      return ids.ToList().Where(i => i != o).ToCollection();
   }

   /// <summary> Adding ObjectIDCollection </summary>
   public static void Add(this ObjectIdCollection ids, DBObjectCollection dbs) => ids.AddRange(dbs.ToIDs());

   /// <summary> Adding ObjectIDCollection </summary>
   public static void Add(this ObjectIdCollection ids, IEnumerable<DBObject> dbs) => ids.AddRange(dbs.ToIDs());

   /// <summary> ObjectIDCollection object to an array. </summary>
   public static ObjectId[] ToArray(this ObjectIdCollection ids)
   {
      return ids.OfType<ObjectId>().ToArray();
   }

   /// <summary> ObjectIDCollection object to an array. </summary>
   public static List<ObjectId> ToList(this ObjectIdCollection ids)
   {
      return ids.OfType<ObjectId>().ToList<ObjectId>();
   }

   /// <summary> 컬렉션을 ObjectIdCollection로 변환 </summary>
   public static ObjectIdCollection ToCollection(this IEnumerable<ObjectId> ids)
   {
      var os = new ObjectIdCollection();
      if (ids == null) return os;
      foreach (var o in ids) os.Add(o);
      return os;
   }

   public static void SetImpiled(this ObjectId id)
   {
      cl.Editor.SetImpliedSelection([id]);
   }

   /// <summary> 컬렉션을 ObjectIdCollection로 변환 </summary>
   public static ObjectIdCollection ToCollection(this ObjectId id) => [id];

   /// <summary> Set the ObjectId collection as the previously selected object. </summary>
   public static void SetImpiled(this ObjectIdCollection _ids)
   {
      cl.Editor.SetImpliedSelection(_ids.ToArray());
   }

   /// <summary> Set the ObjectId collection as the previously selected object. </summary>
   public static void SetImpiled(this IEnumerable<ObjectId> _ids) => _ids.ToCollection().SetImpiled();

   #endregion

   #region getentity

   /// <summary> Gets all extent values ​​from selected entities This method returns Rectangle which completely contains this GeometricExtentsated Extents. </summary>
   public static Extents3d GetExtent(this ObjectIdCollection ids)
   {
      // Sentinels of ±1e9 bound the result. Geometry beyond them is clipped, and only XY is kept,
      // with Z set to 0.
      double minX = 1E+09;
      double minY = 1E+09;
      double maxX = -1E+09;
      double maxY = -1E+09;
      double failed = 0.0;
      foreach (ObjectId objectId in ids)
      {
         Entity objectForRead = objectId.Go<Entity>();
         try
         {
            Extents3d exts = objectForRead.GeometricExtents;
            minX = minX.Min(exts.MinPoint.X);
            minY = minY.Min(exts.MinPoint.Y);
            maxX = maxX.Max(exts.MaxPoint.X);
            maxY = maxY.Max(exts.MaxPoint.Y);
         }
         catch { failed += 1.0; }
      }
      // Returns zero extents only when every entity failed. An empty collection also gives zero
      // extents, since 0 equals 0.
      return failed == ids.Count ? new Extents3d(new Point3d(0, 0, 0), new Point3d(0, 0, 0)) : new Extents3d(new Point3d(minX, minY, 0.0), new Point3d(maxX, maxY, 0.0));
   }

   /// <summary> Gets all extent values ​​from selected entities This method returns Rectangle which completely contains this GeometricExtentsated Extents. </summary>
   public static Extents3d GetExtent(this ObjectId i)
   {
         Entity objectForRead = i.Go<Entity>();
      try
      {
         return objectForRead.GeometricExtents;
      }
      catch { }
      return new Extents3d(new Point3d(0, 0, 0), new Point3d(0, 0, 0));
   }

   public static void ZoomTo(this ObjectIdCollection ids)
   {
      c.AppDoc.Editor.Zoom(ids.GetExtent());
   }

   public static void ZoomTo(this ObjectId id)
   {
      c.AppDoc.Editor.Zoom(id.GetExtent());
   }
   #endregion

   #region 삭제

   #region Erase Functions

   public static void Delete(SelectionSet ss)
   {
      using (Transaction transaction = c.TransactionManager.StartTransaction())
      {
         for (int index = 0; index <= ss.Count - 1; ++index)
         {
            DBObject forWrite = ss[index].ObjectId.Go<DBObject>(OpenMode.ForWrite);
            if (!forWrite.IsErased)
               forWrite.Erase();
            // Disposing a transaction-opened object is harmless. The erase is committed with the
            // transaction.
            forWrite.Dispose();
         }
         transaction.Commit();
      }
   }
   
   public static void Delete(this List<ObjectIdCollection> idss)
   {
      using Transaction tr = c.TransactionManager.StartTransaction();
      foreach (var ids  in idss) 
         foreach (var id in ids) id.Go<DBObject>(tr, OpenMode.ForWrite).Erase();
      tr.Commit();
   }

   public static void Delete(this IEnumerable<ObjectId> ids)
   {
      using Transaction tr = c.TransactionManager.StartTransaction();
      // ElementAt inside the loop re-enumerates a lazy sequence, giving O(n²).
      for (int index = 0; index <= ids.Count() - 1; ++index)
         ids.ElementAt(index).Go<DBObject>(tr, OpenMode.ForWrite).Erase();
      tr.Commit();
   }

   public static void Delete(this ObjectIdCollection ids)
   {
      using Transaction tr = c.TransactionManager.StartTransaction();
      for (int index = 0; index <= ids.Count - 1; ++index)
         ids[index].Go<DBObject>(tr, OpenMode.ForWrite).Erase();
      tr.Commit();
   }

   public static void Delete(this ObjectId id)
   {
      // The transaction is disposed when this method exits.
      using Transaction transaction = c.TransactionManager.StartTransaction();
      DBObject forWrite = id.Go<DBObject>(transaction, OpenMode.ForWrite);
      if (!forWrite.IsErased) forWrite.Erase();
      transaction.Commit();
   }

   public static void Delete(this ObjectId id, Transaction tr)
   {
      DBObject forWrite = id.Go<DBObject>(tr, OpenMode.ForWrite);
      if (!forWrite.IsErased) forWrite.Erase();
   }

   #endregion

   #endregion
}
