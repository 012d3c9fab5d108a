using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad;

public static class GeometryExtensions
{
   /// <summary>
   /// Thin alias over Inside so a call reads with the point first; the test includes the extents'
   /// edges and also compares Z.
   /// </summary>
   public static bool InsideP(this Point3d pt, Extents3d ext2) => pt.Inside(ext2);

   /// <summary>
   /// Names the nine anchor points of a box, the three rows by three columns that GetPoint
   /// resolves.
   /// </summary>
   public enum ExtentsAlign
   {
      MiddleLeft,
      MiddleRight,
      MiddleCenter,
      BottomLeft,
      BottomCenter,
      BottomRight,
      TopLeft,
      TopRight,
      TopCenter
   }

   /// <summary>
   /// Any value outside the nine named members throws, so a cast integer that is not defined fails
   /// here instead of defaulting to a corner.
   /// </summary>
   public static Point3d GetPoint(this Extents3d Extent, ExtentsAlign nal) => nal switch
   {
      ExtentsAlign.MiddleLeft => Extent.MiddleLeft(),
      ExtentsAlign.MiddleRight => Extent.MiddleRight(),
      ExtentsAlign.MiddleCenter => Extent.MiddleCenter(),
      ExtentsAlign.BottomLeft => Extent.BottomLeft(),
      ExtentsAlign.BottomCenter => Extent.BottomCenter(),
      ExtentsAlign.BottomRight => Extent.BottomRight(),
      ExtentsAlign.TopLeft => Extent.TopLeft(),
      ExtentsAlign.TopRight => Extent.TopRight(),
      ExtentsAlign.TopCenter => Extent.TopCenter(),
      _ => throw new ArgumentOutOfRangeException(nameof(nal)),
   };

   /// <summary> 가운데 중앙 점 </summary>
   public static Point3d MiddleCenter(this Extents3d ext) => new((ext.MinPoint.X + ext.MaxPoint.X) / 2d, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2d, (ext.MinPoint.Z + ext.MaxPoint.Z) / 2d);

   /// <summary> 좌측 중앙 점 </summary>
   public static Point3d MiddleLeft(this Extents3d ext) => new(ext.MinPoint.X, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2d, (ext.MaxPoint.Z + ext.MinPoint.Z) / 2d);

   /// <summary> 우측 중앙 점 </summary>
   public static Point3d MiddleRight(this Extents3d ext) => new(ext.MaxPoint.X, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2d, (ext.MaxPoint.Z + ext.MinPoint.Z) / 2d);

   /// <summary> 왼쪽 위 점 </summary>
   public static Point3d TopLeft(this Extents3d ext) => new(ext.MinPoint.X, ext.MaxPoint.Y, ext.MaxPoint.Z);

   /// <summary> 윗쪽 가로 가운데 </summary>
   public static Point3d TopCenter(this Extents3d ext) => new((ext.MinPoint.X + ext.MaxPoint.X) / 2d, ext.MaxPoint.Y, ext.MaxPoint.Z);

   /// <summary> 아랫쪽 가로 가운데 </summary>
   public static Point3d BottomCenter(this Extents3d ext) => new((ext.MaxPoint.X + ext.MinPoint.X) / 2d, ext.MinPoint.Y, ext.MinPoint.Z);

   /// <summary> 오른쪽 위 점 </summary>
   public static Point3d TopRight(this Extents3d ext) => new(ext.MaxPoint.X, ext.MaxPoint.Y, ext.MaxPoint.Z);

   /// <summary> 오른쪽 아래 점 </summary>
   public static Point3d BottomRight(this Extents3d ext) => new(ext.MaxPoint.X, ext.MinPoint.Y, ext.MinPoint.Z);
   
   /// <summary> 영역의 테두리 점 </summary>
   public static Point3dCollection Bound(this Extents3d ext) => [
         new(ext.MaxPoint.X, ext.MaxPoint.Y, 0d),
         new(ext.MinPoint.X, ext.MaxPoint.Y, 0d),
         new(ext.MinPoint.X, ext.MinPoint.Y, 0d),
         new(ext.MaxPoint.X, ext.MinPoint.Y, 0d),
         new(ext.MaxPoint.X, ext.MaxPoint.Y, 0d),
         ];
   /// <summary> 영역의 테두리 점 </summary>
   public static Point3dCollection Bound(this Entity ext) => ext.GeometricExtents.Bound();

   /// <summary> 왼쪽 아래 점 </summary>
   public static Point3d BottomLeft(this Extents3d ext) => new(ext.MinPoint.X, ext.MinPoint.Y, ext.MinPoint.Z);


   /// <summary> 점을 해당 좌표만큼 옮기기 </summary>
   public static Point3d Move(this Point3d p, double x = 0, double y = 0, double z = 0) => new(p.X + x, p.Y + y, p.Z + z);

   /// <summary> X를 기준으로 Point3d 잡기 </summary>
   public static Point3d FixX(this Point3d p, double x = 0) => new(x, p.Y, p.Z);

   /// <summary> Y를 기준으로  Point3d 잡기 </summary>
   public static Point3d FixY(this Point3d p, double y = 0) => new(p.X, y, p.Z);

   /// <summary> 점을 해당 좌표만큼 옮기기 </summary>
   public static Point3d Move(this Point3d p, Vector3d v3d) => new(p.X + v3d.X, p.Y + v3d.Y, p.Z + v3d.Z);

   /// <summary> 점을 해당 좌표만큼 옮기기 </summary>
   public static Point3d Move(this Point3d p, Point3d p1) => p.Move(p1.X, p1.Y, p1.Z);

   /// <summary> 점을 해당 좌표만큼 옮기기 </summary>
   public static Point3d Move(this Point3d p, Point3d p1, Point3d p2)=> new(p.X + (p2.X - p1.X), p.Y + (p2.Y - p1.Y), p.Z + (p2.Z - p1.Z));

   /// <summary>
   /// Mirrors p through p2 and then shifts the result back by (p2 - p1). For example p=(1,0),
   /// p1=(0,0), p2=(2,0) gives (3,0) - (2,0) = (1,0). This is not a reflection across the line
   /// p1-p2.
   /// </summary>
   public static Point3d Mirroring(this Point3d p, Point3d p1, Point3d p2) => p.Mirroring(p2) - (p2 - p1);
   /// <summary>
   /// Point reflection through pcenter in X and Y. Z becomes 2*p.Z - pcenter.Z, which is not the
   /// same formula as X and Y. For example p.Z=1 and pcenter.Z=3 give -1.
   /// </summary>
   public static Point3d Mirroring(this Point3d p, Point3d pcenter) => new(pcenter.X + (pcenter.X - p.X), pcenter.Y + (pcenter.Y - p.Y), p.Z + (pcenter.Z - p.Z));

   /// <summary>
   /// Reflects across the vertical line at x. For example p.X=2 and x=5 give 8.
   /// </summary>
   public static Point3d MirroringX(this Point3d p, double x) => new(x + (x - p.X), p.Y, p.Z);
   /// <summary>
   /// Reflects across the horizontal line at y. For example p.Y=2 and y=5 give 8.
   /// </summary>
   public static Point3d MirroringY(this Point3d p, double y) => new(p.X, y + (y - p.Y), p.Z);

   /// <summary> 점을 회전시키기 </summary>
   public static Point3d Rotate(this Point3d p, Point3d center, double angle)
   {
      // The angle is in radians and counterclockwise positive. The rotation is in the XY plane
      // only and Z is kept.
      double s = Math.Sin(angle);
      double c = Math.Cos(angle);

      // Standard 2D rotation about center. For example (1,0) rotated about the origin by pi/2
      // gives (0,1), up to floating rounding.
      return new((c * (p.X - center.X) - s * (p.Y - center.Y)) + center.X, (s * (p.X - center.X) + c * (p.Y - center.Y)) + center.Y, p.Z);
   }

   /// <summary> 점을 축척하기 </summary>
   public static Point3d Scale(this Point3d p, Point3d center, double scale) => new(((p.X - center.X) * scale) + center.X, ((p.Y - center.Y) * scale) + center.Y, (p.Z - center.Z) + center.Z);

   /// <summary> 중점 구하기 </summary>
   public static Point3d Center(this Extents3d ext) => new((ext.MaxPoint.X + ext.MinPoint.X) / 2d, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2d, (ext.MinPoint.Z + ext.MaxPoint.Z) / 2d);


   /// <summary> 영역 짜리가 다른 영역에 포함됐는지 확인 </summary>    
   public static bool Inside(this Extents3d ext, Extents3d extother) =>
      ext.MinPoint.Inside(extother) && ext.MaxPoint.Inside(extother);

   /// <summary> 점을 기준으로 영역 체크 </summary>
   public static bool Inside(this Point3d ext, Extents3d extother) => !(ext.X.Outside(extother.MinPoint.X, extother.MaxPoint.X) ||
               ext.Y.Outside(extother.MinPoint.Y, extother.MaxPoint.Y) || 
               ext.Z.Outside(extother.MinPoint.Z, extother.MaxPoint.Z));


   /// <summary> 점을 기준으로 영역 체크 </summary>
   public static bool Inside(this Point3d ext, Point3d p1, Point3d p2, double checkvalue = 1e-6) => !(ext.X.Outside(p1.X, p2.X, checkvalue) ||
               ext.Y.Outside(p1.Y, p2.Y, checkvalue) ||
               ext.Z.Outside(p1.Z, p2.Z, checkvalue));
}
