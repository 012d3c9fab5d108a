using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using x = lorlaVik.AutoCad.EDs;
using PrireTia;
using System.Windows.Media.Media3D;

namespace PrireTia
{
	/// <summary>
	/// Wraps one drawing entity and fills this instance from the data stored on it. Mlines, columns
	/// and floors are classified by which application's XData they carry. Other entities keep their
	/// stored values and are placed at their middle center.
	/// </summary>
	public class ItemSegment : ItemBase
	{
		#region 투영된 좌표
		/// <summary>
		/// 측면 이웃목록을 만들는데 사용되는 측면 단순 좌표
		/// </summary>
		public Point3d p01, p02, pn1, pn2;
		#endregion

		public bool HasValue { get; set; }

		/// <summary>
		///  Curve
		/// </summary>
		public Curve Curve { get; set; }
		/// <summary>
		/// Mline을 갖고 있는 경우
		/// </summary>
		public Mline Mline { get; set; }
		/// <summary>
		/// 원점기준 좌표 (디버그용)
		/// </summary>
		public Point3d Position = Point3d.Origin;
		/// <summary>
		/// 원점기준 좌표 (디버그용)
		/// </summary>
		public Point3dCollection Point3dCollection { get; set; }

		/// <summary>
		/// 무시되는 객체인지 알기 위해
		/// </summary>
		public bool isDrawn = false;
		public bool isCount = false;
		public bool FoundMaster = false;
		public double Angle { get; set; }
		public Point3d StartPoint { get; set; }
		public Point3d EndPoint { get; set; }

		public bool IsErase() => Curve.IsErased;
		public string FamilyName { get; set; }
		public string CreateNewType { get; set; } 

		#region Constructor
		public ItemSegment()
		{
			// A new instance starts with "No" until other code sets CreateNewType.
			CreateNewType = "No";
		}
		/// <summary>
		/// 깊은 복사
		/// </summary>
		/// <returns></returns>
		public ItemSegment Clone()
		{
			// Deep copy by round trip: the instance is written to XML text and read back into a
			// fresh instance, so the copy holds only what that text form carries.
			var str = ToString();
			var n = new ItemSegment();
			lorlaVik.AutoCad.XmlIOs.ReadXML<ItemSegment>(n, str); return n;
		}
		#endregion

		#region 읽기
		static ItemSegment ReadFrom(DBObject db)
		{
			// Stored values are read under the class name, the same key that Save writes. Curve is
			// set with "as", so it stays null for an Mline or a region.
			var n = new ItemSegment(); n.Read(db, nameof(ItemSegment)); n.Curve = db as Curve;
			return n;
		}

		public ItemSegment(Entity cv) : this(cv, Matrix3d.Identity) { }

		public ItemSegment(Entity cv, Matrix3d m3d)
		{
			// A null entity returns at once, so BaseLevels stays null and HasValue stays false.
			if (cv == null) return;

			BaseLevels = new List<string>();

			ObjectId = cv.ObjectId;

			HasValue = false;
			// The Mline tests run in the order Beam, Wall, Opening, Door, and the first XData
			// found wins. An Mline with none of these is left with HasValue false and no stored
			// values read.
			if (cv is Mline mline)
			{
				if (cv.GetXDataForApplication(ItemType.Beam.XName()) != null)
				{
					HasValue = true;
					ItemType = ItemType.Beam;
					Mline = mline;

					#region 좌표
					Point3dCollection = new Point3dCollection();
					// Vertices are mapped through m3d, so StartPoint and EndPoint are in the
					// caller's space. First() throws if the Mline yields no vertices.
					foreach (var p3d in mline.Coordinates()) Point3dCollection.Add(p3d.TransformBy(m3d));
					StartPoint = Point3dCollection.First();
					EndPoint = Point3dCollection.Last();
					#endregion

					var n = ReadFrom(mline);
					// The endpoints are set on n after Read, so they replace the stored X1..Y2
					// before n is copied onto this.
					n.X1 = StartPoint.X;
					n.Y1 = StartPoint.Y;
					n.X2 = EndPoint.X;
					n.Y2 = EndPoint.Y;
					n.HasValue = true;
					n.ItemType = ItemType.Beam;
					n.StartPoint = StartPoint; n.EndPoint = EndPoint;
					n.CopyPropertiesTo(this);
				}
				else if (cv.GetXDataForApplication(ItemType.Wall.XName()) != null)
				{
					HasValue = true;
					ItemType = ItemType.Wall;
					Mline = mline;

					#region 좌표
					Point3dCollection = new Point3dCollection();
					foreach (var p3d in mline.Coordinates()) Point3dCollection.Add(p3d.TransformBy(m3d));
					StartPoint = Point3dCollection.First();
					EndPoint = Point3dCollection.Last();
					#endregion
					var n = ReadFrom(mline);
					n.X1 = StartPoint.X;
					n.Y1 = StartPoint.Y;
					n.X2 = EndPoint.X;
					n.Y2 = EndPoint.Y;
					n.HasValue = true;
					n.ItemType = ItemType.Wall;
					n.StartPoint = StartPoint; n.EndPoint = EndPoint;
					n.CopyPropertiesTo(this);
				}
				else if (cv.GetXDataForApplication(ItemType.Opening.XName()) != null)
				{
					HasValue = true;
					ItemType = ItemType.Opening;
					Mline = mline;

					#region 좌표
					Point3dCollection = new Point3dCollection();
					foreach (var p3d in mline.Coordinates()) Point3dCollection.Add(p3d.TransformBy(m3d));
					StartPoint = Point3dCollection.First();
					EndPoint = Point3dCollection.Last();
					#endregion
					var n = ReadFrom(mline);
					n.X1 = StartPoint.X;
					n.Y1 = StartPoint.Y;
					n.X2 = EndPoint.X;
					n.Y2 = EndPoint.Y;
					n.HasValue = true;
					n.ItemType = ItemType.Opening;
					n.StartPoint = StartPoint; n.EndPoint = EndPoint;
					n.CopyPropertiesTo(this);
				}
				else if (cv.GetXDataForApplication(ItemType.Door.XName()) != null)
				{
					HasValue = true;
					ItemType = ItemType.Door;
					Mline = mline;

					#region 좌표
					Point3dCollection = new Point3dCollection();
					foreach (var p3d in mline.Coordinates()) Point3dCollection.Add(p3d.TransformBy(m3d));
					StartPoint = Point3dCollection.First();
					EndPoint = Point3dCollection.Last();
					#endregion
					var n = ReadFrom(mline);
					n.X1 = StartPoint.X;
					n.Y1 = StartPoint.Y;
					n.X2 = EndPoint.X;
					n.Y2 = EndPoint.Y;
					n.HasValue = true;
					n.ItemType = ItemType.Door;
					n.StartPoint = StartPoint; n.EndPoint = EndPoint;
					n.CopyPropertiesTo(this);
				}
			}
			else if (cv.GetXDataForApplication(ItemType.Column.XName()) != null
					&& cv is Autodesk.AutoCAD.DatabaseServices.Curve cl)
			{
				// A column needs both the Column XData and a Curve entity. Its X1/X2 and Y1/Y2 are
				// set to the same point, its transformed middle center.
				ItemType = ItemType.Column;
				Curve = cl;

				#region 좌표
				Point3dCollection = new Point3dCollection();
				foreach (var p3d in cl.Coordinates()) Point3dCollection.Add(p3d.TransformBy(m3d));
				#endregion
				var n = ReadFrom(cl);
				var cent = cl.MiddleCenter().TransformBy(m3d);
				n.X1 = cent.X;
				n.Y1 = cent.Y;
				n.X2 = cent.X;
				n.Y2 = cent.Y;
				n.HasValue = true;
				n.ItemType = ItemType.Column;
				n.CopyPropertiesTo(this);
			}
			else if (cv.GetXDataForApplication(ItemType.Floor.XName()) != null)
			{
				ItemType = ItemType.Floor;

				#region 좌표
				// For floors, HasValue is not set on n. It becomes true below only once a usable
				// outer loop is found.
				var n = ReadFrom(cv);
				n.CopyPropertiesTo(this);
				// Only a Region, Hatch or Curve gives a region, and it is built from a clone or a
				// conversion, not the entity itself. Any other entity type leads to the "rg=null"
				// message.
				Region rg = cv is Region region ? region.Clone() as Region
					: cv is Hatch hatch ? hatch.ToRegion()
					: cv is Curve curve ? (curve.Clone() as Curve).ToRegion()
					: null;
				if (rg != null)
				{
					var cen = rg.Centroid();
					X1 = cen.X;
					X2 = cen.X;
					Y1 = cen.Y;
					Y2 = cen.Y;
					this.InitialList();

					x.Princ(" ItemSegment rg.Area=" + rg.Area);
					// Loops of area 0.001 or less are dropped, and the rest are sorted largest
					// first, so the first loop handled becomes the outer boundary.
					var dbs = rg.ToPolyline().Where(x => x.Area > 0.001).OrderBy(x => -x.Area).ToList();
					if (dbs != null && dbs.Count > 0)
					{
						x.Princ(" ItemSegment rg.Area=" + rg.Area + "/ dbs=" + dbs.Count);
						var counted = new List<Polyline>();
						foreach (var pl in dbs)
						{
							// Loops already taken as holes of an earlier loop are skipped here.
							if (counted.Contains(pl)) continue; else counted.Add(pl);
							if (!HasValue)
							{
								HasValue = true;
								Coordinates = pl.Coordinates().Select(x => x.TransformBy(m3d)).ToList();
								Items = pl.Explode<Curve>().Select(x => new NamedLine(x, m3d)).ToList();
								// Example: loops of area 100, 50 and 20, where only the 20 has its
								// middle center inside the 100. The 100 becomes Coordinates/Items
								// with the 20 as its hole, and the 50 becomes a Friend.
								var holes = dbs.Where(x => !counted.Contains(x) && x.MiddleCenter().Inside(pl.Coordinates())).ToList();
								if (holes.Count > 0)
								{
									foreach (var hole in holes)
									{
										counted.Add(hole);

										var n3 = new ItemSegment();
										n3.Items = hole.Explode<Curve>().Select(x => new NamedLine(x, m3d)).ToList();
										Holes.Add(n3);
									}
								}
							}
							else
							{
								// Each further loop that is not a hole becomes a Friend with its
								// own Items and holes.
								var n2 = new ItemSegment();
								n2.Items = pl.Explode<Curve>().Select(x => new NamedLine(x, m3d)).ToList();
								if (Friends == null) Friends = new List<ItemSegment>(); Friends.Add(n2);

								var holes = dbs.Where(x => !counted.Contains(x) && x.MiddleCenter().Inside(pl.Coordinates())).ToList();
								if (holes.Count > 0)
								{
									if (n2.Holes == null) n2.Holes = new List<ItemSegment>();
									foreach (var hole in holes)
									{
										counted.Add(hole);
										var n3 = new ItemSegment(); n3.Items = hole.Explode<Curve>().Select(x => new NamedLine(x, m3d)).ToList();
										n2.Holes.Add(n3);
									}
								}
							}
						}
						x.Princ(ItemType + " Result: Items=" + Items.Count + " Holes=" + Holes.Count + " Friends=" + Friends.Count);
					}
					else x.Princ(" ItemSegment dbs=null or dbs.count == 0");
				}
				else x.Princ(" ItemSegment rg=null");
				#endregion
			}
			else
			{
				#region 좌표
				// Any other entity keeps its stored values but is placed at its transformed middle
				// center.
				var n = ReadFrom(cv);
				var cent = cv.MiddleCenter().TransformBy(m3d);
				n.X1 = cent.X;
				n.Y1 = cent.Y;
				n.X2 = cent.X;
				n.Y2 = cent.Y;
				n.HasValue = true;
				n.CopyPropertiesTo(this);
				#endregion
			}

			// Guarantees at least one entry by falling back to the single BaseLevel.
			if (!BaseLevels.Any()) BaseLevels.Add(BaseLevel);
		}
		#endregion

		#region 기능 함수들
		#region 근접도 측정
		/// <summary>
		/// Returns the smaller 2D distance from this p02 to the other segment's p02 or pn2.
		/// </summary>
		public double MinDist(ItemSegment seg) => Maths.Min(
			p02.Dist2d(seg.p02), p02.Dist2d(seg.pn2));
		#endregion

		#region 참조 선 저장 함수들
		public void Save(DBObject db)
		{
			// Stores the XML text from ToString in the entity's extension dictionary, keyed by the
			// runtime type name.
			db.SetXDictionaryXrecordData(GetType().Name, new TypedValue((int)DxfCode.ExtendedDataAsciiString, ToString()));
		}
		#endregion

		#region 복제 읽기 쓰기
		public override string ToString()
		{
			return this.ToXE().ToString();
		}
		#endregion

		#region 찾는 기능들
		public ItemSegment FindMasterIn(List<ItemSegment> Masters, string bs = null)
		{
			// Returns the first master of the same ItemType whose level and name match, or null if
			// none does. A master with no BaseLevel matches any level. Otherwise its BaseLevel or
			// one of its GetBaseLevels entries must equal bs, or this item's BaseLevel when bs is
			// null.
			var n = Masters.FirstOrDefault(x =>
			x.ItemType == ItemType
				//레벨 설정이 리스트뿐만 아니라, 단수일 수 있으니까, 예전코드 강화
				&& (x.BaseLevel == null || x.BaseLevel == "" || x.BaseLevel.Eq(bs ?? BaseLevel) || x.GetBaseLevels.Any(l => l.Any("All") || (l != null && l.Eq(bs ?? BaseLevel))))
				&& (x.Name ?? "UnNamedMaster").Eq(Name ?? "UnNamedItem"));
			return n;
		}
		#endregion
		#endregion

		/// <summary>
		/// For floors, the transformed vertices of the largest loop.
		/// </summary>
		public List<Point3d> Coordinates { get; set; }
		public List<NamedLine> Items { get; set; }

		/// <summary>
		/// Inner loops found inside the outer loop, each holding only Items.
		/// </summary>
		public List<ItemSegment> Holes { get; set; }
		/// <summary>
		/// Further separate loops from the same floor entity, each with its own Holes.
		/// </summary>
		public List<ItemSegment> Friends { get; set; }
	}
}
