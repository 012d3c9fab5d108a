using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

/// <summary>
/// Transforms open objects in place. Objects that are not entities are skipped without error.
/// </summary>
public static class TransformExtensions
{
   /// <summary> 객체들을 벡터만큼 옮기기 </summary>
   public static void Move<T>(this IEnumerable<T> cs, Vector3d v3d) where T : Entity
   {
      // Each entity is upgraded to write if needed, so the caller must be inside a transaction
      // that allows writes.
      foreach (T e in cs) e.Move(v3d);
   }

   /// <summary> 객체들을 해당 좌표만큼 옮기기 </summary>
   public static void Move<T>(this IEnumerable<T> cs, double x, double y = 0, double z = 0) where T : Entity => cs.Move(new Vector3d(x, y, z));

   /// <summary> 곡선의 시작점을 해당 점으로 옮기기 </summary>
   public static void Move(this Curve c, Point3d pt) => c.Move(c.StartPoint, pt);

   /// <summary> 객체를 해당 좌표만큼 옮기기 </summary>
   public static void Move(this DBObject d, double x, double y = 0, double z = 0) => d.Move(new Vector3d(x, y, z));

   /// <summary> 객체를 벡터만큼 옮기기 </summary>
   public static void Move(this DBObject d, Vector3d v3d) => Transform(d, Matrix3d.Displacement(v3d));

   /// <summary> 객체를 두 점 사이만큼 옮기기 </summary>
   public static void Move(this DBObject d, Point3d p1, Point3d p2) => d.Move(p2 - p1);

   /// <summary> 두 점을 잇는 선을 기준으로 대칭 </summary>
   public static void Mirroring(this DBObject d, Point3d p1, Point3d p2) => Transform(d, Matrix3d.Mirroring(new Line3d(p1, p2)));

   /// <summary> 객체를 회전시키기 </summary>
   public static void Rotate(this DBObject d, Point3d center, double angle) => Transform(d, Matrix3d.Rotation(angle, Vector3d.ZAxis, center));

   /// <summary> 객체를 축척하기 </summary>
   public static void Scale(this DBObject d, Point3d center, double scale) => Transform(d, Matrix3d.Scaling(scale, center));

   /// <summary>
   /// The object is upgraded only when it is not already write-enabled, because calling UpgradeOpen
   /// on an object already open for write throws.
   /// </summary>
   private static void Transform(DBObject d, Matrix3d m3d)
   {
      // Non-entity objects have nothing to transform, so they are returned unchanged.
      if (d is not Entity e) return;
      if (!e.IsWriteEnabled) e.UpgradeOpen();
      e.TransformBy(m3d);
   }
}
