/*
 * Extension helpers that move AutoCAD objects between memory and a drawing database. Appending is
 * done by the ToDatabase overloads, and the ToDBS overloads do the reverse, turning selections or
 * ids back into open objects. Other helpers clone block references with their attributes, and
 * toggle highlight and visibility. Overloads without a Transaction start and commit their own on
 * the working or active database. Overloads that take one only do the work inside it and leave
 * committing to the caller. Appending always targets db.CurrentSpaceId, the space currently active
 * in that database.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
	/// <summary>
	/// SelectionSet扩展方法
	/// </summary>
	public static class SS
	{
		
		
		#region 选择集相关
		/// <summary>
		/// 转为选择集
		/// </summary>
		public static SelectionSet ToSelectionSet(this IEnumerable<ObjectId> ids) => SelectionSet.FromObjectIds(ids.ToArray());
		/// <summary>
		/// 转为选择集
		/// </summary>
		public static SelectionSet ToSelectionSet(this ObjectIdCollection ids) => SelectionSet.FromObjectIds(ids.ToArray());
		
		/// <summary>
		/// 存储AutoCAD对象到数据库模型空间（显示出来）
		/// </summary>
		/// <param name="tr">事务，建议用DatabaseManager.CurrentDoc.TransactionManager.StartTransaction<Transaction>()</param>
		public static ObjectId ToDatabase(this DBObject o, Transaction tr)
		{
			// Resolves the target database from HostApplicationServices.WorkingDatabase, which may
			// differ from the active document's database during side-database work.
			Database db = HostApplicationServices.WorkingDatabase;
			return o.ToDatabase(tr, db);
		}
		/// <summary>
		/// 存储AutoCAD对象到数据库模型空间（显示出来）
		/// </summary>
		/// <param name="tr">事务，建议用DatabaseManager.CurrentDoc.TransactionManager.StartTransaction<Transaction>()</param>
		public static ObjectId ToDatabase(this DBObject o, Transaction tr, Database db)
		{
			// Stays ObjectId.Null unless the append succeeds, so callers can test the result
			// against Null to see whether anything was added.
			ObjectId id = ObjectId.Null;

			// Opens the active space for write; the last two arguments skip erased records and
			// force-open on a locked layer.
			BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;

			Entity ent = o as Entity;
			// Only Entity objects can live in a block table record, so other DBObject types fall
			// through and return ObjectId.Null.
			if (!ent.IsNull())
				try
				{
					id = btr.AppendEntity(ent);
					// Registers the new entity with the transaction, so it is kept on commit and
					// dropped on abort; the caller owns that commit.
					tr.AddNewlyCreatedDBObject(ent, true);
				}
				catch { }

			return id;
		}
		/// <summary>
		/// 存储AutoCAD对象到数据库模型空间（显示出来）
		/// </summary>
		public static ObjectId ToDatabase(
			this DBObject o)
		{
			// A null input returns ObjectId.Null before any transaction is started.
			if (o.IsNull()) return ObjectId.Null;
			ObjectId id = ObjectId.Null;
			Database db = HostApplicationServices.WorkingDatabase;
			using (Transaction tr = db.TransactionManager.StartTransaction())
			{
				BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
				Entity ent = o as Entity;
				if (!ent.IsNull())
					try
					{
						id = btr.AppendEntity(ent);
						tr.AddNewlyCreatedDBObject(ent, true);
					}
					catch { }
				// Commits even when the append was skipped or threw, so the call always ends its
				// own transaction cleanly.
				tr.Commit();

			}
			return id;
		}
		/// <summary>
		/// 存储一组AutoCAD对象到数据库模型空间（显示出来）
		/// </summary>
		public static ObjectIdCollection ToDatabase<T>(this IEnumerable<T> dbs)
			where T : DBObject
		{
			ObjectIdCollection ids = new ObjectIdCollection();
			// Count() enumerates the sequence once before the loop enumerates it again.
			if (dbs.Count() == 0) return ids;
			Database db = HostApplicationServices.WorkingDatabase;
			using (Transaction tr = db.TransactionManager.StartTransaction())
			{
				BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
				foreach (T o in dbs)
				{
					DBObject dbo = o as DBObject;
					Entity ent = dbo as Entity;
					 
					// Entities that already have an ObjectId are already database-resident, so
					// they are skipped. The returned collection therefore holds only the new ids
					// and need not line up index-for-index with the input.
					if (ent.IsNull() || ent.ObjectId != ObjectId.Null) continue;
					ids.Add(btr.AppendEntity(ent));
					tr.AddNewlyCreatedDBObject(ent, true);
				}
				tr.Commit();

			}

			return ids;
		}
		/// <summary>
		/// 存储一组AutoCAD对象到数据库模型空间（显示出来）
		/// </summary>
		/// <param name="color">颜色序号0-256</param>
		public static ObjectIdCollection ToDatabase(this DBObjectCollection dbs, int color = -1)
		{
			ObjectIdCollection ids = new ObjectIdCollection();
			if (dbs.Count == 0) return ids;
			Database db = HostApplicationServices.WorkingDatabase;
			// The document lock from Curs.LockDocument wraps the transaction, so the write happens
			// while that lock is held.
			using (Curs.LockDocument())
			{
				using (Transaction tr = db.TransactionManager.StartTransaction())
				{
					BlockTableRecord btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
					// Delegates to the overload taking an open transaction and space record, so
					// the color rule and skipping logic live in one place.
					ids = ToDatabase(dbs, tr, btr, color);
					tr.Commit();
				}
			}
			
			return ids;
		}
		/// <param name="tr">加了锁的读/写事务</param>
		/// <param name="btr">块表版本记录（开启写模式），可以理解为空间</param>
		/// <param name="color">颜色序号0-256</param>
		public static ObjectIdCollection ToDatabase<T>(this List<T> dbs, Transaction tr, BlockTableRecord btr, int color = -1) where T : DBObject => dbs.ToCollection().ToDatabase(tr, btr, color);
		/// <param name="tr">加了锁的读/写事务</param>
		/// <param name="btr">块表版本记录（开启写模式），可以理解为空间</param>
		/// <param name="color">颜色序号0-256</param>
		public static ObjectIdCollection ToDatabase<T>(this IEnumerable<T> dbs, Transaction tr, BlockTableRecord btr, int color = -1) where T : DBObject => dbs.ToCollection().ToDatabase(tr, btr, color);
		/// <param name="tr">加了锁的读/写事务</param>
		/// <param name="btr">块表版本记录（开启写模式），可以理解为空间</param>
		/// <param name="color">颜色序号0-256</param>
		public static ObjectIdCollection ToDatabase(this DBObjectCollection dbs, Transaction tr, BlockTableRecord btr, int color = -1)
		{
			ObjectIdCollection ids = new ObjectIdCollection();
			if (dbs.Count == 0) return ids;
			
			foreach (DBObject o in dbs)
			{
				Entity ent = o as Entity;
				if (ent.IsNull() || ent.ObjectId != ObjectId.Null) continue;
				// Only indices 0 to 256 are applied; the default -1, or anything outside that
				// range, leaves the entity's own color. For example, color 1 sets ColorIndex to 1,
				// while 300 changes nothing.
				if (color >= 0 && color <= 256) ent.ColorIndex = color;
				ids.Add(btr.AppendEntity(ent));
				tr.AddNewlyCreatedDBObject(ent, true);
			}
			
			return ids;
		}
		/// <summary>
		/// 从SelectionSet中返回图元到新建图元对象集
		/// </summary>
		/// <param name="om">图元的开启模式，默认只读</param>
		public static DBObjectCollection ToDBS(this SelectionSet ss, OpenMode om = OpenMode.ForRead)
		{
			// Uses the active document's database, not WorkingDatabase, so the selection set must
			// come from that document.
			Database db = Application.DocumentManager.MdiActiveDocument.Database;
			DBObjectCollection dbs = new DBObjectCollection();
			using (Transaction tr = db.TransactionManager.StartTransaction())
			{
				dbs = ss.ToDBS(tr, om);
				tr.Commit();
			}
			return dbs;
		}
		/// <summary>
		/// 从SelectionSet中返回图元到新建图元对象集
		/// </summary>
		/// <param name="tr">加了锁的读/写事务</param>
		/// <param name="om">图元的开启模式，默认只读</param>
		public static DBObjectCollection ToDBS(this SelectionSet ss, Transaction tr, OpenMode om = OpenMode.ForRead)
		{
			DBObjectCollection dbs = new DBObjectCollection();
			foreach (SelectedObject  id in ss)
			{
				// Each object is opened in the requested mode through the given transaction, so
				// its open state follows that transaction.
				DBObject dbo = tr.GetObject(id.ObjectId, om);
				dbs.Add(dbo);
			}
			return dbs;
		}
		/// <summary>
		/// 从ObjectIdCollection中返回图元到新建图元对象集
		/// </summary>
		/// <param name="om">图元的开启模式，默认只读</param>
		public static DBObjectCollection ToDBS(this ObjectIdCollection ids, OpenMode om = OpenMode.ForRead)
		{
			Database db = Application.DocumentManager.MdiActiveDocument.Database;
			DBObjectCollection dbs = new DBObjectCollection();
			using (Transaction tr = db.TransactionManager.StartTransaction())
			{
				// The Transaction-first overload below does the per-id opening; this method only
				// supplies and commits the transaction.
				dbs = tr.ToDBS(ids, om);
				tr.Commit();
			}
			return dbs;
		}
		/// <summary>
		/// 从ObjectIdCollection中返回图元到新建图元对象集
		/// </summary>
		/// <param name="tr">加了锁的读/写事务</param>
		/// <param name="om">图元的开启模式，默认只读</param>
		public static DBObjectCollection ToDBS(this Transaction tr, ObjectIdCollection ids, OpenMode om = OpenMode.ForRead)
		{
			DBObjectCollection dbs = new DBObjectCollection();
			foreach (ObjectId id in ids)
			{
				DBObject dbo = tr.GetObject(id, om);
				dbs.Add(dbo);
			}
			return dbs;
		}
		/// <summary>
		/// 从ObjectIdCollection中返回图元到新建图元对象集
		/// </summary>
		/// <param name="tr">加了锁的读/写事务</param>
		/// <param name="om">图元的开启模式，默认只读</param>
		public static DBObjectCollection ToDBS(this ObjectIdCollection ids, Transaction tr, OpenMode om = OpenMode.ForRead)
		{
			// Argument-order variant that forwards to the Transaction-first overload.
			return tr.ToDBS(ids, om);
		}
		/// <summary>
		/// 克隆块图元
		/// </summary>
		public static void CloneBlocks(ObjectIdCollection ids, ref DBObjectCollection dbs, ref List<List<AttributeReference>> atrss)
		{
			// Both out lists are replaced, so any contents passed in by the caller are discarded.
			dbs = new DBObjectCollection();
			atrss = new List<List<AttributeReference>>();
			using (Transaction tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
			{
				foreach (ObjectId id in ids)
				{
					BlockReference bri = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
					if (bri.IsNull()) continue;
					// Clone yields a copy not yet in any database, ready to be appended later, for
					// example with ToDatabase.
					dbs.Add(bri.Clone() as DBObject);
					List<AttributeReference> atrs = new List<AttributeReference>();
					foreach (ObjectId atrid in bri.AttributeCollection)
					{
						AttributeReference atr = tr.GetObject(atrid, OpenMode.ForRead) as AttributeReference;
						if (atr.IsNull()) continue;
						atrs.Add(atr.Clone() as AttributeReference);
					}
					// One attribute list is added per cloned block, so atrss[i] belongs to dbs[i];
					// ids that are not block references add to neither list.
					atrss.Add(atrs);
				}
				tr.Commit();
			}
		}
		/// <summary>
		/// 图元高亮
		/// </summary>
		public static void Hightlight(this ObjectId id, Transaction tr = null)
		{
			// Without a transaction, the method opens and commits its own on the id's database;
			// otherwise it works inside the caller's and leaves committing to them.
			if(tr.IsNull())
			{
				using (Transaction trscs = id.Database.TransactionManager.StartTransaction())
				{
					Entity e = trscs.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
					if (!e.IsNull()) e.Highlight();
					trscs.Commit();
				}
			}
			else
			{
				Entity e = tr.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
				if (!e.IsNull()) e.Highlight();
			}
			
		}
		/// <summary>
		/// 图元高亮集合
		/// </summary>
		public static void Hightlight(this List<ObjectId> ids) => ids.ToCollection().Hightlight();
		/// <summary>
		/// 图元退出高亮集合
		/// </summary>
		public static void UnHighlight(this List<ObjectId> ids) => ids.ToCollection().UnHighlight();
		/// <summary>
		/// 图元高亮集合
		/// </summary>
		public static void Hightlight(this ObjectIdCollection ids)
		{
			//新增，优化执行效率
			if (ids.Count == 0 || ids[0].Database == null) return;

			// All ids are opened through the first id's database, so the collection is expected to
			// come from a single database.
			using (Transaction trscs = ids[0].Database.TransactionManager.StartTransaction())
			{
				foreach (ObjectId id in ids)
				{
					
					Entity e = trscs.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
					// Entities without bounds or that are hidden are left alone.
					if (!e.IsNull() && e.Bounds.HasValue && e.Visible) e.Highlight();
				}
				trscs.Commit();
			}
			
		}
		/// <summary>
		/// 图元退出高亮集合
		/// </summary>
		public static void UnHighlight(this ObjectIdCollection ids)
		{
			//新增，优化执行效率
			if (ids.Count == 0 || ids[0].Database == null) return;
			using (Transaction trscs = ids[0].Database.TransactionManager.StartTransaction())
			{
				foreach (ObjectId id in ids)
				{

					Entity e = trscs.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
					// Applies the same bounds and visibility filter as Hightlight, so
					// unhighlighting covers the same entities that call would have highlighted.
					if (!e.IsNull() && e.Bounds.HasValue && e.Visible) e.Unhighlight();
				}
				trscs.Commit();
			}
		}
		/// <summary>
		/// 图元退出高亮
		/// </summary>
		public static void UnHightlight(this ObjectId id, Transaction tr = null)
		{
			// Same transaction handling as Hightlight: its own committed transaction when none is
			// passed, otherwise the caller's.
			if (tr.IsNull())
			{
				using (Transaction trscs = id.Database.TransactionManager.StartTransaction())
				{
					Entity e = trscs.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
					if (!e.IsNull()) e.Unhighlight();
					trscs.Commit();
				}
			}
			else
			{
				Entity e = tr.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
				if (!e.IsNull()) e.Unhighlight();
			}
		}
		/// <summary>
		/// 图元显示
		/// </summary>
		public static void Visible(this ObjectId id, bool visible = false)
		{
			using (Transaction tr = id.Database.TransactionManager.StartTransaction())
			{
				Entity e = tr.GetObject(id, OpenMode.ForWrite, false, true) as Entity;
				// Erased entities are skipped; note that the default visible = false hides the
				// entity.
				if (!e.IsNull() && !e.IsErased) {
					e.Visible = visible;
					// The exact-type check means only plain BlockReference objects also have their
					// attribute references toggled, so the attributes follow the block's
					// visibility.
					if (e.GetType() == typeof(BlockReference))
					{
						var blkref = e as BlockReference;
						foreach (ObjectId attID in blkref.AttributeCollection)
						{
							AttributeReference attRef = tr.GetObject(attID, OpenMode.ForWrite, false, true) as AttributeReference;
							attRef.Visible = visible;
						}
					}
				}
				
				tr.Commit();
			}
		}
		/// <summary>
		/// 图元显示
		/// </summary>
		public static void Visible(this ObjectIdCollection ids, bool visible = false)
		{
			// Each id gets its own transaction through the single-id overload; ids already erased
			// are skipped up front.
			foreach (ObjectId id in ids) if(!id.IsErased) id.Visible(visible);
		}
		#endregion
	}
}
