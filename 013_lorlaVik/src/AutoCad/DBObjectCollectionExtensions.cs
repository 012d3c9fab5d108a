/*
 * Extension methods that query, filter, move, copy and write AutoCAD database objects, working
 * mostly on DBObjectCollection, typed lists and ObjectId lists. Type filtering uses "is" checks or
 * exact GetType comparisons, and many overloads forward to one another; for example, every Move
 * overload builds a displacement and applies it through TransformBy. Geometry changes are applied
 * in place, so code that needs the originals copies them first with Clone, as the Mirror overloads
 * do before they place copies. Methods that read ObjectIds either take the caller's Transaction or
 * open and commit their own on the id's database (the first id's, for lists).
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.EditorInput;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
	public static partial class DBObjectCollectionExtensions
	{
		/// <summary>
		/// Erases every item that has a database id, optionally only those passing the predicate.
		/// </summary>
		public static void Erase<T>(this IEnumerable<T> ss, Func<T, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			// The cast to IEnumerable<DBObject> makes this call bind to the
			// Where<T>(IEnumerable<DBObject>, Func<T, bool>) overload below, which keeps the items
			// that are T and pass the predicate.
			IEnumerable<T> enumerable = (predicate != null) ? ((IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.DBObject>)ss).Where(predicate) : ss;
			foreach (T item in enumerable)
			{
				try
				{
					// Objects that are not in a database carry ObjectId.Null and are skipped, so
					// clones built in memory pass through untouched.
					if (item.ObjectId != global::Autodesk.AutoCAD.DatabaseServices.ObjectId.Null)
					{
						item.Erase(erasing: true);
					}
					continue;
				}
				catch (AccessViolationException ex)
				{
					// The message is reported through EDs.Princ and the loop moves on, so one
					// failing object does not stop the rest; other exception types leave the
					// method.
					EDs.Princ("Erase: Eraseee=" + ex.Message);
					continue;
				}
			}
		}

		/// <summary>
		/// Same erase for a DBObjectCollection, but with no exception handling, so an exception on
		/// one object stops the loop and leaves later objects unerased.
		/// </summary>
		public static void Erase(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs)
		{
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject db in dbs)
			{
				if (db.ObjectId != global::Autodesk.AutoCAD.DatabaseServices.ObjectId.Null)
				{
					db.Erase(erasing: true);
				}
			}
		}

		/// <summary>
		/// Removes each given object from the collection; the objects themselves are left as they
		/// are.
		/// </summary>
		public static void Remove<T>(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, IEnumerable<T> ss) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			foreach (T s in ss)
			{
				dbs.Remove((global::Autodesk.AutoCAD.DatabaseServices.DBObject)s);
			}
		}

		/// <summary>
		/// Params form of the overload above, so single objects can be passed without building a
		/// sequence.
		/// </summary>
		public static void Remove<T>(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, params T[] ss) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			foreach (T val in ss)
			{
				dbs.Remove((global::Autodesk.AutoCAD.DatabaseServices.DBObject)val);
			}
		}

		/// <summary>
		/// Keeps only elements of type TSource before the predicate runs, so the index handed to
		/// the predicate counts positions among those elements, not in the collection. For [Line,
		/// Circle, Line] with TSource Line, the two lines get indices 0 and 1.
		/// </summary>
		public static IEnumerable<TSource> Where<TSource>(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, Func<TSource, int, bool> predicate)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObject[] collection = dbs.ToArray();
			return collection.OfType<TSource>().Where(predicate);
		}

		/// <summary>
		/// Returns a new list of the elements that are of type T, then passes them through the
		/// predicate when one is given. Elements of other types, and null elements, fail the "is T"
		/// test and are dropped. The same body is repeated below for Entity and Curve sequences.
		/// </summary>
		public static List<T> Where<T>(this IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.DBObject> dbs, Func<T, bool> predicate = null)
		{
			if (predicate == null)
			{
				return (from x in dbs
					where x is T
					select x).Cast<T>().ToList();
			}
			return (from x in dbs
				where x is T
				select x).ToArray().Where(x => x is T)
				.Cast<T>()
				.Where(predicate)
				.ToList();
		}

		/// <summary>
		/// Collects the DBText items of dbs, then adds the DBText parts from the Explode call on
		/// each MText. The predicate is applied last, so it filters the original texts and the
		/// exploded ones alike.
		/// </summary>
		public static List<global::Autodesk.AutoCAD.DatabaseServices.DBText> ExplodeToText<T>(this IEnumerable<T> dbs, Func<global::Autodesk.AutoCAD.DatabaseServices.DBText, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.Entity
		{
			List<global::Autodesk.AutoCAD.DatabaseServices.DBText> list = dbs.Where<global::Autodesk.AutoCAD.DatabaseServices.DBText>().Clone();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.MText item in dbs.Where<global::Autodesk.AutoCAD.DatabaseServices.MText>())
			{
				foreach (object item2 in item.Explode())
				{
					// Explode can yield objects of several kinds; only DBText results are kept.
					if (item2 is global::Autodesk.AutoCAD.DatabaseServices.DBText)
					{
						list.Add(item2 as global::Autodesk.AutoCAD.DatabaseServices.DBText);
					}
				}
			}
			if (predicate != null)
			{
				return list.Where<global::Autodesk.AutoCAD.DatabaseServices.DBText>(predicate).ToList();
			}
			return list;
		}

		/// <summary>
		/// Turns each MText into one new single-line DBText instead of exploding it, and appends it
		/// after the DBText items already in dbs. Those existing items are the same objects as in
		/// dbs, while the new ones have no ObjectId until written to a database. The predicate runs
		/// last over both kinds.
		/// </summary>
		public static List<global::Autodesk.AutoCAD.DatabaseServices.DBText> BurstToText<T>(this IEnumerable<T> dbs, Func<global::Autodesk.AutoCAD.DatabaseServices.DBText, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.Entity
		{
			List<global::Autodesk.AutoCAD.DatabaseServices.DBText> list = dbs.Where<global::Autodesk.AutoCAD.DatabaseServices.DBText>();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.MText item in dbs.Where<global::Autodesk.AutoCAD.DatabaseServices.MText>())
			{
				global::Autodesk.AutoCAD.DatabaseServices.DBText dBText = new global::Autodesk.AutoCAD.DatabaseServices.DBText();
				// An MText height below 1E-05 is treated as unset and replaced by the height of
				// its bounds: for a height of 0 and bounds from Y=2 to Y=7, Height(item) gives 5.
				dBText.Height = ((item.Height < 1E-05) ? Height(item) : item.Height);
				dBText.TextString = item.Text;
				dBText.HorizontalMode = global::Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter;
				dBText.VerticalMode = global::Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid;
				// For non-left justifications AutoCAD places a DBText by its AlignmentPoint, so
				// Position and AlignmentPoint are both set to the same point from MiddleCenter.
				dBText.Position = item.MiddleCenter();
				dBText.AlignmentPoint = item.MiddleCenter();
				dBText.Rotation = item.Rotation;
				list.Add(dBText);
			}
			if (predicate != null)
			{
				return list.Where<global::Autodesk.AutoCAD.DatabaseServices.DBText>(predicate).ToList();
			}
			return list;
		}

		/// <summary>
		/// Same type filter as the DBObject overload, taking an Entity sequence.
		/// </summary>
		public static List<T> Where<T>(this IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.Entity> dbs, Func<T, bool> predicate = null)
		{
			if (predicate == null)
			{
				return (from x in dbs
					where x is T
					select x).Cast<T>().ToList();
			}
			return (from x in dbs
				where x is T
				select x).ToArray().Where(x => x is T)
				.Cast<T>()
				.Where(predicate)
				.ToList();
		}

		/// <summary>
		/// Same type filter again, taking a Curve sequence.
		/// </summary>
		public static List<T> Where<T>(this IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.Curve> dbs, Func<T, bool> predicate = null)
		{
			if (predicate == null)
			{
				return (from x in dbs
					where x is T
					select x).Cast<T>().ToList();
			}
			return (from x in dbs
				where x is T
				select x).ToArray().Where(x => x is T)
				.Cast<T>()
				.Where(predicate)
				.ToList();
		}

		/// <summary>
		/// Returns the first element of type T that passes the predicate, or default(T), which is
		/// null for reference types, when none does or the list is empty.
		/// </summary>
		public static T FirstOrDefault<T>(this List<global::Autodesk.AutoCAD.DatabaseServices.DBObject> dbs, Func<T, bool> predicate = null)
		{
			if (predicate == null)
			{
				return (from x in dbs
					where x is T
					select x).Cast<T>().FirstOrDefault();
			}
			return (from x in dbs
				where x is T
				select x).ToArray().Where(x => x is T)
				.Cast<T>()
				.FirstOrDefault(predicate);
		}

		/// <summary>
		/// Same search over a list of entities.
		/// </summary>
		public static T FirstOrDefault<T>(this List<global::Autodesk.AutoCAD.DatabaseServices.Entity> dbs, Func<T, bool> predicate = null)
		{
			if (predicate == null)
			{
				return (from x in dbs
					where x is T
					select x).Cast<T>().FirstOrDefault();
			}
			return (from x in dbs
				where x is T
				select x).ToArray().Where(x => x is T)
				.Cast<T>()
				.FirstOrDefault(predicate);
		}

		/// <summary>
		/// Same search over a list of curves.
		/// </summary>
		public static T FirstOrDefault<T>(this List<global::Autodesk.AutoCAD.DatabaseServices.Curve> dbs, Func<T, bool> predicate = null)
		{
			if (predicate == null)
			{
				return (from x in dbs
					where x is T
					select x).Cast<T>().FirstOrDefault();
			}
			return (from x in dbs
				where x is T
				select x).ToArray().Where(x => x is T)
				.Cast<T>()
				.FirstOrDefault(predicate);
		}

		/// <summary>
		/// Same search over a DBObjectCollection, turned into an array first.
		/// </summary>
		public static T FirstOrDefault<T>(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, Func<T, bool> predicate = null)
		{
			if (predicate == null)
			{
				return (from x in dbs.ToArray()
					where x is T
					select x).Cast<T>().FirstOrDefault();
			}
			return (from x in dbs.ToArray()
				where x is T
				select x).ToArray().Where(x => x is T)
				.Cast<T>()
				.FirstOrDefault(predicate);
		}

		/// <summary>
		/// Untyped form: the predicate receives each element as object.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObject FirstOrDefault(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, Func<object, bool> predicate = null)
		{
			if (predicate == null)
			{
				// With no predicate this returns the first element, whatever its type, or null on
				// an empty collection.
				return dbs.Count > 0 ? dbs[0] : null;
			}
			return dbs.ToArray().FirstOrDefault(predicate) as global::Autodesk.AutoCAD.DatabaseServices.DBObject;
		}

		/// <summary>
		/// The first element of type T, or default(T) when there is none.
		/// </summary>
		public static T FirstOrDefault<T>(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs)
		{
			return (from x in dbs.ToArray()
				where x is T
				select x).Cast<T>().FirstOrDefault();
		}

		/// <summary>
		/// Type filtering is done by ToList&lt;T&gt; below; the predicate, when given, is applied
		/// to its result.
		/// </summary>
		public static List<T> Where<T>(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, Func<T, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			if (predicate == null)
			{
				return dbs.ToList<T>();
			}
			return dbs.ToList<T>(null).Where(predicate).ToList();
		}

		/// <summary>
		/// Matches the exact runtime type, so subclasses do not match. With tp = typeof(Curve), a
		/// collection of Line objects gives an empty result, because each element's GetType() is
		/// Line.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection Where(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, Type tp)
		{
			return (from x in dbs.ToArray()
				where ((object)x).GetType() == tp
				select x).ToCollection();
		}

		/// <summary>
		/// Only DBText elements are changed; their text passes through the Rep extension with the
		/// given strings. Other objects, MText included, are left alone.
		/// </summary>
		public static void Replace(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, params string[] strs)
		{
			foreach (object db in dbs)
			{
				if (db is global::Autodesk.AutoCAD.DatabaseServices.DBText)
				{
					global::Autodesk.AutoCAD.DatabaseServices.DBText dBText = db as global::Autodesk.AutoCAD.DatabaseServices.DBText;
					dBText.TextString = dBText.TextString.Rep(strs);
				}
			}
		}

		/// <summary>
		/// Treats strs as (old, new) pairs applied in order, each on the result of the previous
		/// one. A trailing unpaired string is ignored, since the loop stops at Length - 1: with
		/// {"A", "B", "C"} only A becomes B. Pairs can chain: {"A", "B", "B", "C"} turns "A" into
		/// "C". Null entries of the list are skipped.
		/// </summary>
		public static void Replace<T>(this List<T> dbs, params string[] strs) where T : global::Autodesk.AutoCAD.DatabaseServices.DBText
		{
			foreach (T db in dbs)
			{
				global::Autodesk.AutoCAD.DatabaseServices.DBText dBText = db as global::Autodesk.AutoCAD.DatabaseServices.DBText;
				if (dBText != null)
				{
					string textString = dBText.TextString;
					for (int i = 0; i < strs.Length - 1; i += 2)
					{
						textString = textString.Replace(strs[i], strs[i + 1]);
					}
					dBText.TextString = textString;
				}
			}
		}

		/// <summary>
		/// Same pass over the list, but each text goes through the ReplaceIgnoreCase string
		/// extension.
		/// </summary>
		public static void ReplaceIgnoreCase<T>(this List<T> dbs, params string[] strs) where T : global::Autodesk.AutoCAD.DatabaseServices.DBText
		{
			foreach (T db in dbs)
			{
				global::Autodesk.AutoCAD.DatabaseServices.DBText dBText = db as global::Autodesk.AutoCAD.DatabaseServices.DBText;
				if (dBText != null)
				{
					dBText.TextString = dBText.TextString.ReplaceIgnoreCase(strs);
				}
			}
		}

		/// <summary>
		/// Exchanges two strings in the DBText objects of the collection in three passes through
		/// the placeholder "SWApTextDBS123". txt1 is parked first because replacing txt2 with txt1
		/// before that would leave the old and new txt1 indistinguishable.
		/// </summary>
		public static void SwapTextstring(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, string txt1, string txt2)
		{
			dbs.Replace(txt1, "SWApTextDBS123");
			dbs.Replace(txt2, txt1);
			dbs.Replace("SWApTextDBS123", txt2);
		}

		/// <summary>
		/// Vertical size of the object's bounding box, 0 when Bounds has no value. Bounds from
		/// (0,2) to (4,7) give 5.
		/// </summary>
		public static double Height(this global::Autodesk.AutoCAD.DatabaseServices.DBObject d)
		{
			global::Autodesk.AutoCAD.DatabaseServices.Extents3d? bounds = d.Bounds;
			if (!bounds.HasValue)
			{
				return 0.0;
			}
			return bounds.Value.MaxPoint.Y - bounds.Value.MinPoint.Y;
		}

		/// <summary>
		/// Horizontal size of the bounding box; a null object or missing bounds gives 0. Bounds
		/// from (1,0) to (4,3) give 3.
		/// </summary>
		public static double Width(this global::Autodesk.AutoCAD.DatabaseServices.DBObject d)
		{
			if (d == null)
			{
				return 0.0;
			}
			global::Autodesk.AutoCAD.DatabaseServices.Extents3d? bounds = d.Bounds;
			if (!bounds.HasValue)
			{
				return 0.0;
			}
			return bounds.Value.MaxPoint.X - bounds.Value.MinPoint.X;
		}

		/// <summary>
		/// Places four copies of the collection. A clone is flipped by flipy, then the clone and
		/// the original each go through the two-matrix Mirror below with flipx and m3d, giving an
		/// unflipped and an x-flipped group for each. The ids come back as the clone's pair, then
		/// the original's pair, and the caller's objects end up transformed by m3d. An empty
		/// collection returns an empty id collection and writes nothing.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection Mirror(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Matrix3d flipx, global::Autodesk.AutoCAD.Geometry.Matrix3d flipy, global::Autodesk.AutoCAD.Geometry.Matrix3d m3d, string discribe00 = "", string discribe01 = "", string discribe10 = "", string discribe11 = "")
		{
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val = new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			if (dbs.Count == 0)
			{
				return val;
			}
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val2 = dbs.Clone();
			val2.TransformBy(flipy);
			val.Add(val2.Mirror(flipx, m3d, discribe10, discribe11));
			val.Add(dbs.Mirror(flipx, m3d, discribe00, discribe01));
			return val;
		}

		/// <summary>
		/// The clone is taken before dbs is transformed, so both start from the same geometry. The
		/// original gets m3d alone; the clone gets mflip and then m3d, so its combined transform is
		/// m3d times mflip, and swapping the two calls generally gives a different result. Each set
		/// is written with ToDatabase and grouped under its own description, and the original's ids
		/// come first in the result.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection Mirror(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Matrix3d mflip, global::Autodesk.AutoCAD.Geometry.Matrix3d m3d, string discribe = "", string fdiscribe = "")
		{
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val = new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			if (dbs.Count == 0)
			{
				return val;
			}
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val2 = dbs.Clone();
			dbs.TransformBy(m3d);
			val2.TransformBy(mflip);
			val2.TransformBy(m3d);
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val3 = dbs.ToDatabase();
			val3.Group(discribe);
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val4 = val2.ToDatabase();
			val4.Group(fdiscribe);
			val.Add(val3);
			val.Add(val4);
			return val;
		}

		/// <summary>
		/// Writes four versions of one entity, in this order: a clone under m3d; a clone under
		/// mflip then m3d; a clone of the entity after mflip025, under mflip then m3d; and the
		/// entity itself under mflip025 then m3d. The entity passed in is changed and written
		/// itself, and a non-Entity gives an empty result.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection Mirror(this global::Autodesk.AutoCAD.DatabaseServices.DBObject d, global::Autodesk.AutoCAD.Geometry.Matrix3d m3d, global::Autodesk.AutoCAD.Geometry.Matrix3d mflip, global::Autodesk.AutoCAD.Geometry.Matrix3d mflip025)
		{
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val = new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			global::Autodesk.AutoCAD.DatabaseServices.Entity entity = d as global::Autodesk.AutoCAD.DatabaseServices.Entity;
			if (entity != null)
			{
				global::Autodesk.AutoCAD.DatabaseServices.Entity entity2 = entity.Clone() as global::Autodesk.AutoCAD.DatabaseServices.Entity;
				entity2.TransformBy(m3d);
				val.Add(((global::Autodesk.AutoCAD.DatabaseServices.DBObject)entity2).ToDatabase());
				entity2 = (entity.Clone() as global::Autodesk.AutoCAD.DatabaseServices.Entity);
				entity2.TransformBy(mflip);
				entity2.TransformBy(m3d);
				val.Add(((global::Autodesk.AutoCAD.DatabaseServices.DBObject)entity2).ToDatabase());
				// From here the original carries mflip025, so the next clone inherits it, while
				// the first two clones were taken before this step.
				entity.TransformBy(mflip025);
				entity2 = (entity.Clone() as global::Autodesk.AutoCAD.DatabaseServices.Entity);
				entity2.TransformBy(mflip);
				entity2.TransformBy(m3d);
				val.Add(((global::Autodesk.AutoCAD.DatabaseServices.DBObject)entity2).ToDatabase());
				entity.TransformBy(m3d);
				val.Add(((global::Autodesk.AutoCAD.DatabaseServices.DBObject)entity).ToDatabase());
			}
			return val;
		}

		/// <summary>
		/// Writes two versions: the entity itself moved by m3d, and a clone flipped by mflip and
		/// then moved by m3d. The clone is taken before the entity is transformed; cloning
		/// afterwards would give the clone m3d twice.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection Mirror(this global::Autodesk.AutoCAD.DatabaseServices.DBObject d, global::Autodesk.AutoCAD.Geometry.Matrix3d mflip, global::Autodesk.AutoCAD.Geometry.Matrix3d m3d)
		{
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val = new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			global::Autodesk.AutoCAD.DatabaseServices.Entity entity = d as global::Autodesk.AutoCAD.DatabaseServices.Entity;
			if (entity != null)
			{
				global::Autodesk.AutoCAD.DatabaseServices.Entity entity2 = entity.Clone() as global::Autodesk.AutoCAD.DatabaseServices.Entity;
				entity.TransformBy(m3d);
				val.Add(((global::Autodesk.AutoCAD.DatabaseServices.DBObject)entity).ToDatabase());
				entity2.TransformBy(mflip);
				entity2.TransformBy(m3d);
				val.Add(((global::Autodesk.AutoCAD.DatabaseServices.DBObject)entity2).ToDatabase());
			}
			return val;
		}

		/// <summary>
		/// Writes the collection with ToDatabase and groups the new ids under the description. An
		/// empty collection returns an empty id collection before anything is written.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ToGroup2(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, string discribe = "")
		{
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val = new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			if (dbs.Count == 0)
			{
				return val;
			}
			val = dbs.ToDatabase();
			val.Group(discribe);
			return val;
		}

		/// <summary>
		/// Same as ToGroup2, but the objects are first transformed in place by m3d, so the caller's
		/// objects keep the new geometry.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection TransformToGroup(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Matrix3d m3d, string discribe = "")
		{
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection val = new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			if (dbs.Count == 0)
			{
				return val;
			}
			dbs.TransformBy(m3d);
			val = dbs.ToDatabase();
			val.Group(discribe);
			return val;
		}

		/// <summary>
		/// Intersects the two unbounded lines through p1-p2 and p3-p4, so the point may lie outside
		/// both segments: (0,0)-(1,0) and (5,-1)-(5,1) give (5,0). Reading array[0] requires
		/// IntersectWith to have returned at least one point, which lines that do not meet cannot
		/// give.
		/// </summary>
		public static global::Autodesk.AutoCAD.Geometry.Point3d Intersect(global::Autodesk.AutoCAD.Geometry.Point3d p1, global::Autodesk.AutoCAD.Geometry.Point3d p2, global::Autodesk.AutoCAD.Geometry.Point3d p3, global::Autodesk.AutoCAD.Geometry.Point3d p4)
		{
			global::Autodesk.AutoCAD.Geometry.Line3d entity = new global::Autodesk.AutoCAD.Geometry.Line3d(p1, p2);
			global::Autodesk.AutoCAD.Geometry.Line3d entity2 = new global::Autodesk.AutoCAD.Geometry.Line3d(p3, p4);
			global::Autodesk.AutoCAD.Geometry.Point3d[] array = entity.IntersectWith(entity2);
			return array[0];
		}

		/// <summary>
		/// Puts the elements into a new DBObjectCollection through the params Add overload in this
		/// class; the objects are the same, not copies. The sequence is enumerated twice, once by
		/// Count() and once by ToArray(), so a deferred query runs twice.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection ToCollection(this IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.DBObject> dbs)
		{
			if (dbs.Count() <= 0)
			{
				return new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			}
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val = new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			val.Add(dbs.ToArray());
			return val;
		}

		/// <summary>
		/// Reads index Count - 1 directly, so it needs a non-empty collection.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObject LastOrDefault(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs)
		{
			return dbs[dbs.Count - 1];
		}

		/// <summary>
		/// Builds a vector from the offsets and forwards to Move(Vector3d), which skips moves
		/// shorter than 1E-08.
		/// </summary>
		public static void Move(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, double x, double y = 0.0, double z = 0.0)
		{
			global::Autodesk.AutoCAD.Geometry.Vector3d v3d = new global::Autodesk.AutoCAD.Geometry.Vector3d(x, y, z);
			dbs.Move(v3d);
		}

		/// <summary>
		/// Moves by the vector from p1 to p2: p1 (1,2,0) and p2 (4,6,0) give (3,4,0), length 5. A
		/// vector shorter than 1E-08 leaves the objects untouched.
		/// </summary>
		public static void Move(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Point3d p1, global::Autodesk.AutoCAD.Geometry.Point3d p2)
		{
			global::Autodesk.AutoCAD.Geometry.Vector3d vector3d = p1.GetVectorTo(p2);
			if (!(vector3d.Length < 1E-08))
			{
				dbs.TransformBy(global::Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(vector3d));
			}
		}

		public static void Move(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Vector3d v3d)
		{
			if (!(v3d.Length < 1E-08))
			{
				dbs.TransformBy(global::Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(v3d));
			}
		}

		/// <summary>
		/// Uses the point as a vector from the origin and, unlike the vector overload, applies it
		/// with no length check.
		/// </summary>
		public static void Move(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Point3d v3d)
		{
			dbs.TransformBy(global::Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(v3d.GetAsVector()));
		}

		/// <summary>
		/// The collection is built from the list's own objects, so the move reaches them.
		/// </summary>
		public static void Move<T>(this List<T> dbs, global::Autodesk.AutoCAD.Geometry.Point3d p1, global::Autodesk.AutoCAD.Geometry.Point3d p2) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			dbs.ToCollection().Move(p1, p2);
		}

		public static void Move<T>(this List<T> dbs, global::Autodesk.AutoCAD.Geometry.Vector3d v3d) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			dbs.ToCollection().Move(v3d);
		}

		/// <summary>
		/// The point is taken as a vector from the origin, which then goes through the 1E-08 check
		/// of Move(Vector3d).
		/// </summary>
		public static void Move<T>(this List<T> dbs, global::Autodesk.AutoCAD.Geometry.Point3d v3d) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			dbs.ToCollection().Move(v3d.GetAsVector());
		}

		/// <summary>
		/// Rotates about an axis parallel to Z through pt; Matrix3d.Rotation takes the angle in
		/// radians. The angle is printed through EDs.Princ first.
		/// </summary>
		public static void Rotate(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Point3d pt, double angle)
		{
			EDs.Princ("Rotate dsf fed: angle= " + angle);
			dbs.TransformBy(global::Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(angle, global::Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, pt));
		}

		/// <summary>
		/// foreach casts each element to Entity, so a non-Entity object in the collection throws
		/// InvalidCastException after the objects before it have already been transformed.
		/// </summary>
		public static void TransformBy(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.Geometry.Matrix3d m3d)
		{
			foreach (global::Autodesk.AutoCAD.DatabaseServices.Entity db in dbs)
			{
				db.TransformBy(m3d);
			}
		}

		/// <summary>
		/// Same Entity cast as TransformBy, applying SetLayer to each entity.
		/// </summary>
		public static void SetLayer(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, string la)
		{
			foreach (global::Autodesk.AutoCAD.DatabaseServices.Entity db in dbs)
			{
				db.SetLayer(la);
			}
		}

		/// <summary>
		/// Fills a new collection with copies made by DBObject.Clone, so transforming the copies
		/// leaves the originals as they were; the Mirror overloads rely on this.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection Clone(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val = new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject db in dbs)
			{
				val.Add(db.Clone() as global::Autodesk.AutoCAD.DatabaseServices.DBObject);
			}
			return val;
		}

		/// <summary>
		/// A null selection gives an empty id collection.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection IDS(this SelectionSet ss)
		{
			if (ss == null)
			{
				return new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			}
			return new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(ss.GetObjectIds());
		}

		/// <summary>
		/// A null result, a status other than OK (such as a cancelled prompt) or a missing value
		/// all give an empty id collection.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection IDS(this PromptSelectionResult ss)
		{
			if (ss == null || ss.Status != PromptStatus.OK || ss.Value == null)
			{
				return new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
			}
			return new global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(ss.Value.GetObjectIds());
		}

		/// <summary>
		/// Unlike the IEnumerable overload below, null entries are added as they are.
		/// </summary>
		public static void Add(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, params global::Autodesk.AutoCAD.DatabaseServices.DBObject[] prs)
		{
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject dBObject in prs)
			{
				dbs.Add(dBObject);
			}
		}

		/// <summary>
		/// Null entries are skipped.
		/// </summary>
		public static void Add(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.DBObject> prs)
		{
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject pr in prs)
			{
				if (pr != null)
				{
					dbs.Add(pr);
				}
			}
		}

		/// <summary>
		/// The objects now sit in both collections; nothing is copied.
		/// </summary>
		public static void Add(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs0)
		{
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject db in dbs0)
			{
				dbs.Add(db);
			}
		}

		/// <summary>
		/// Removes every object of dbs0 from dbs.
		/// </summary>
		public static void Remove(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs0)
		{
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject db in dbs0)
			{
				dbs.Remove(db);
			}
		}

		/// <summary>
		/// Reads all ids in one transaction on the database of the first id, so every id is
		/// expected to come from that database. Non-entities, entities without bounds and invisible
		/// entities are skipped; if none remain, the default Extents3d is returned. An empty list,
		/// or a first id with no database, returns a new Extents3d without opening a transaction.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.Extents3d GetExtents(this List<global::Autodesk.AutoCAD.DatabaseServices.ObjectId> ids)
		{
			if (ids.Count == 0 || ids[0].Database == null)
			{
				return new global::Autodesk.AutoCAD.DatabaseServices.Extents3d();
			}
			// The first measured entity starts the extents, so the result does not take in the
			// origin. For one box from (10,10) to (20,20), the result is (10,10) to (20,20).
			global::Autodesk.AutoCAD.DatabaseServices.Extents3d result = default(global::Autodesk.AutoCAD.DatabaseServices.Extents3d);
			bool found = false;
			using (global::Autodesk.AutoCAD.DatabaseServices.Transaction transaction = ids[0].Database.TransactionManager.StartTransaction())
			{
				foreach (global::Autodesk.AutoCAD.DatabaseServices.ObjectId id in ids)
				{
					global::Autodesk.AutoCAD.DatabaseServices.Entity entity = transaction.GetObject(id, global::Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) as global::Autodesk.AutoCAD.DatabaseServices.Entity;
					if (entity == null || !entity.Bounds.HasValue || !entity.Visible)
					{
						continue;
					}
					if (found)
					{
						// Two boxes (0,0)-(2,1) and (5,3)-(6,4) give (0,0)-(6,4) after AddExtents.
						result.AddExtents(entity.Bounds.Value);
					}
					else
					{
						result = entity.Bounds.Value;
					}
					found = true;
				}
				transaction.Commit();
				return result;
			}
		}

		/// <summary>
		/// Joins the bounds of in-memory entities, skipping nulls and entities without bounds;
		/// unlike the id overload, visibility is not checked. An exception on one entity is caught
		/// and that entity is skipped. With nothing measured, the default Extents3d is returned.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.Extents3d GetExtents(this IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.Entity> dbs)
		{
			global::Autodesk.AutoCAD.DatabaseServices.Extents3d result = default(global::Autodesk.AutoCAD.DatabaseServices.Extents3d);
			bool found = false;
			foreach (global::Autodesk.AutoCAD.DatabaseServices.Entity db in dbs)
			{
				try
				{
					if (!(db == null) && db.Bounds.HasValue)
					{
						if (found)
						{
							result.AddExtents(db.Bounds.Value);
						}
						else
						{
							result = db.Bounds.Value;
						}
						found = true;
					}
					continue;
				}
				catch
				{
					continue;
				}
			}
			return result;
		}

		/// <summary>
		/// Skips objects whose exact type is listed in excepts; a null or empty excepts skips
		/// nothing. With excepts {typeof(DBText)}, DBText objects are left out but MText is still
		/// measured, and a subclass of a listed type is not excluded. Exceptions on single objects
		/// are swallowed as in the overload above.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.Extents3d GetExtents(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, params Type[] excepts)
		{
			global::Autodesk.AutoCAD.DatabaseServices.Extents3d result = default(global::Autodesk.AutoCAD.DatabaseServices.Extents3d);
			bool found = false;
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject db in dbs)
			{
				try
				{
					global::Autodesk.AutoCAD.DatabaseServices.Entity entity = db as global::Autodesk.AutoCAD.DatabaseServices.Entity;
					if (entity != null && entity.Bounds.HasValue && (excepts == null || excepts.Length == 0 || !excepts.Contains(((object)entity).GetType())))
					{
						if (found)
						{
							result.AddExtents(entity.Bounds.Value);
						}
						else
						{
							result = entity.Bounds.Value;
						}
						found = true;
					}
					continue;
				}
				catch
				{
					continue;
				}
			}
			return result;
		}

		/// <summary>
		/// Each element is cast to Curve by foreach, so any other type throws. The points of all
		/// curves are joined, then cleaned with RemoveDuplicate(1E-05) and RemoveStraight(0.001);
		/// the List overload below uses 1.0 and 0.01, so the same curves can give different points.
		/// </summary>
		public static global::Autodesk.AutoCAD.Geometry.Point3dCollection Coordinates(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs)
		{
			global::Autodesk.AutoCAD.Geometry.Point3dCollection val = new global::Autodesk.AutoCAD.Geometry.Point3dCollection();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.Curve db in dbs)
			{
				val.Add(db.Coordinates());
			}
			val.RemoveDuplicate(1E-05);
			val.RemoveStraight(0.001);
			return val;
		}

		/// <summary>
		/// Points are appended curve by curve in list order before the cleanup runs over them all.
		/// </summary>
		public static List<global::Autodesk.AutoCAD.Geometry.Point3d> Coordinates(this List<global::Autodesk.AutoCAD.DatabaseServices.Curve> cvs)
		{
			List<global::Autodesk.AutoCAD.Geometry.Point3d> list = new List<global::Autodesk.AutoCAD.Geometry.Point3d>();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.Curve cv in cvs)
			{
				list.Add(cv.Coordinates().ToList());
			}
			list.RemoveDuplicate(1.0);
			list.RemoveStraight(0.01);
			return list;
		}

		/// <summary>
		/// Returns the end points that no other end point lies within tol of. Each point is counted
		/// against all start and end points, itself included, so a count of 1 means alone. For
		/// lines (0,0)-(1,0) and (1,0)-(1,1), the shared (1,0) is counted twice and dropped,
		/// leaving (0,0) and (1,1). A closed curve's start and end coincide, so they are not
		/// returned. The check is quadratic in the number of curves.
		/// </summary>
		public static global::Autodesk.AutoCAD.Geometry.Point3dCollection LonelyPoints(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, double tol = 0.001)
		{
			List<global::Autodesk.AutoCAD.Geometry.Point3d> list = new List<global::Autodesk.AutoCAD.Geometry.Point3d>();
			List<global::Autodesk.AutoCAD.Geometry.Point3d> list2 = new List<global::Autodesk.AutoCAD.Geometry.Point3d>();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.Curve item in dbs)
			{
				list2.Add(item.StartPoint);
				list2.Add(item.EndPoint);
			}
			foreach (global::Autodesk.AutoCAD.Geometry.Point3d lonely in list2)
			{
				if (list2.Count((global::Autodesk.AutoCAD.Geometry.Point3d x) => x.DistanceTo(lonely) < tol) <= 1)
				{
					list.Add(lonely);
				}
			}
			return list.ToCollection();
		}

		/// <summary>
		/// Same test on any Curve sequence, returning a List instead of a Point3dCollection.
		/// </summary>
		public static List<global::Autodesk.AutoCAD.Geometry.Point3d> LonelyPoints(this IEnumerable<global::Autodesk.AutoCAD.DatabaseServices.Curve> dbs, double tol = 0.001)
		{
			List<global::Autodesk.AutoCAD.Geometry.Point3d> list = new List<global::Autodesk.AutoCAD.Geometry.Point3d>();
			List<global::Autodesk.AutoCAD.Geometry.Point3d> list2 = new List<global::Autodesk.AutoCAD.Geometry.Point3d>();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.Curve item in dbs)
			{
				list2.Add(item.StartPoint);
				list2.Add(item.EndPoint);
			}
			foreach (global::Autodesk.AutoCAD.Geometry.Point3d lonely in list2)
			{
				if (list2.Count((global::Autodesk.AutoCAD.Geometry.Point3d x) => x.DistanceTo(lonely) < tol) <= 1)
				{
					list.Add(lonely);
				}
			}
			return list;
		}

		/// <summary>
		/// Non-Entity elements are skipped; the pieces from each entity's Explode are gathered in a
		/// new collection.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection Explode(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val = new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject db in dbs)
			{
				global::Autodesk.AutoCAD.DatabaseServices.Entity entity = db as global::Autodesk.AutoCAD.DatabaseServices.Entity;
				if (entity != null)
				{
					val.Add(entity.Explode());
				}
			}
			return val;
		}

		/// <summary>
		/// Null entities are skipped; each entity's Explode&lt;TResult&gt; output is appended to
		/// the result.
		/// </summary>
		public static List<TResult> Explode<T, TResult>(this IEnumerable<T> dbs) where T : global::Autodesk.AutoCAD.DatabaseServices.Entity where TResult : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			List<TResult> list = new List<TResult>();
			foreach (T db in dbs)
			{
				global::Autodesk.AutoCAD.DatabaseServices.Entity entity = db;
				if (entity != null)
				{
					list.Add(entity.Explode<TResult>());
				}
			}
			return list;
		}

		/// <summary>
		/// Same, for a list of any DBObject type; elements that are not entities are skipped.
		/// </summary>
		public static List<T> Explode<T>(this List<T> dbs) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			List<T> list = new List<T>();
			foreach (T db in dbs)
			{
				global::Autodesk.AutoCAD.DatabaseServices.Entity entity = db as global::Autodesk.AutoCAD.DatabaseServices.Entity;
				if (entity != null)
				{
					list.Add(entity.Explode());
				}
			}
			return list;
		}

		/// <summary>
		/// Same, gathering each entity's Explode output into one Entity list.
		/// </summary>
		public static List<global::Autodesk.AutoCAD.DatabaseServices.Entity> Explode<T>(this IEnumerable<T> dbs) where T : global::Autodesk.AutoCAD.DatabaseServices.Entity
		{
			List<global::Autodesk.AutoCAD.DatabaseServices.Entity> list = new List<global::Autodesk.AutoCAD.DatabaseServices.Entity>();
			foreach (T db in dbs)
			{
				global::Autodesk.AutoCAD.DatabaseServices.Entity entity = db;
				if (entity != null)
				{
					list.Add(entity.Explode());
				}
			}
			return list;
		}

		/// <summary>
		/// Returns a new collection without the given objects, matched by Contains; with null or no
		/// objects to skip, every element is kept. dbs itself is not changed.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection Skip(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, params global::Autodesk.AutoCAD.DatabaseServices.DBObject[] ds)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val = new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObject db in dbs)
			{
				if (ds == null || ds.Length == 0 || !ds.Contains(db))
				{
					val.Add(db);
				}
			}
			return val;
		}

		/// <summary>
		/// Keeps elements that pass "is T", so nulls and other types drop out, then applies the
		/// predicate if one is given.
		/// </summary>
		public static List<T> ToList<T>(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, Func<T, bool> predicate = null)
		{
			List<T> list = new List<T>();
			foreach (object db in dbs)
			{
				if (db is T)
				{
					T item = (T)db;
					list.Add(item);
				}
			}
			if (predicate != null)
			{
				return list.Where(predicate).ToList();
			}
			return list;
		}

		/// <summary>
		/// Forwards to the ToList overload that opens the ids in tr with mode om.
		/// </summary>
		public static List<T> ToDBS<T>(this List<global::Autodesk.AutoCAD.DatabaseServices.ObjectId> ids, global::Autodesk.AutoCAD.DatabaseServices.Transaction tr, global::Autodesk.AutoCAD.DatabaseServices.OpenMode om = global::Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, Func<T, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			return ids.ToList(tr, om, predicate);
		}

		/// <summary>
		/// Opens the matching objects through tr and upgrades each to write before Erase, because
		/// objects opened ForRead, the default, cannot be erased. The caller must commit tr for the
		/// erasure to be kept.
		/// </summary>
		public static void Erase<T>(this List<global::Autodesk.AutoCAD.DatabaseServices.ObjectId> ids, global::Autodesk.AutoCAD.DatabaseServices.Transaction tr, global::Autodesk.AutoCAD.DatabaseServices.OpenMode om = global::Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, Func<T, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			foreach (T item in ids.ToList(tr, om, predicate))
			{
				if (!item.IsWriteEnabled)
				{
					item.UpgradeOpen();
				}
				((global::Autodesk.AutoCAD.DatabaseServices.DBObject)item).Erase();
			}
		}

		/// <summary>
		/// Same forwarding for an ObjectIdCollection.
		/// </summary>
		public static List<T> ToDBS<T>(this global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ids, global::Autodesk.AutoCAD.DatabaseServices.Transaction tr, global::Autodesk.AutoCAD.DatabaseServices.OpenMode om = global::Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, Func<T, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			return ids.ToList(tr, om, predicate);
		}

		/// <summary>
		/// Flattens the collections into one, keeping the same objects.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection ToCollection(this List<global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection> dbs)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val = new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			foreach (global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection db in dbs)
			{
				val.Add(db);
			}
			return val;
		}

		/// <summary>
		/// Exchanges the elements at i and j through a temporary; i equal to j leaves the
		/// collection unchanged.
		/// </summary>
		public static void Swap(this global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection dbs, int i, int j)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObject value = dbs[i];
			dbs[i] = dbs[j];
			dbs[j] = value;
		}

		/// <summary>
		/// Opens the object for read in a short transaction on its own database and returns a copy
		/// made by Clone before the commit; the copy is returned, not the object the transaction
		/// opened.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObject Clone(this global::Autodesk.AutoCAD.DatabaseServices.ObjectId id)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObject result = null;
			using (global::Autodesk.AutoCAD.DatabaseServices.Transaction transaction = id.Database.TransactionManager.StartTransaction())
			{
				global::Autodesk.AutoCAD.DatabaseServices.DBObject object1 = transaction.GetObject(id, global::Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead);
				result = object1.Clone() as global::Autodesk.AutoCAD.DatabaseServices.DBObject;
				transaction.Commit();
			}
			return result;
		}

		/// <summary>
		/// Returning early on an empty selection keeps the ids overload below from reading ids[0].
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection Clone(this SelectionSet ss)
		{
			global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ids = ss.IDS();
			if (ids.Count == 0)
			{
				return new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			}
			return ids.Clone();
		}

		/// <summary>
		/// Needs at least one id, since the transaction is started on the database of ids[0] and
		/// every id is read in it. Each opened object is copied with Clone into the result.
		/// </summary>
		public static global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection Clone(this global::Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ids)
		{
			global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection val = new global::Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
			using (global::Autodesk.AutoCAD.DatabaseServices.Transaction transaction = ids[0].Database.TransactionManager.StartTransaction())
			{
				foreach (global::Autodesk.AutoCAD.DatabaseServices.ObjectId id in ids)
				{
					global::Autodesk.AutoCAD.DatabaseServices.DBObject object1 = transaction.GetObject(id, global::Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead);
					val.Add(object1.Clone() as global::Autodesk.AutoCAD.DatabaseServices.DBObject);
				}
				transaction.Commit();
			}
			return val;
		}

		/// <summary>
		/// Opens a transaction on the first id's database and hands it, with the predicate, to the
		/// transaction overload of Clone; the predicate is applied again to what comes back. An
		/// empty list returns an empty list without a transaction.
		/// </summary>
		public static List<T> Clone<T>(this List<global::Autodesk.AutoCAD.DatabaseServices.ObjectId> ids, Func<T, bool> predicate = null) where T : global::Autodesk.AutoCAD.DatabaseServices.DBObject
		{
			if (ids.Count == 0)
			{
				return new List<T>();
			}
			List<T> list = new List<T>();
			using (global::Autodesk.AutoCAD.DatabaseServices.Transaction transaction = ids[0].Database.TransactionManager.StartTransaction())
			{
				list = ids.Clone(transaction, predicate);
				transaction.Commit();
			}
			return (predicate != null) ? list.Where(predicate).ToList() : list;
		}
	}
}
