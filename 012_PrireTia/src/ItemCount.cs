/*
 * Extends ItemSegment with counting and extent data. A 3D solid takes its properties from its
 * MIVELIA.BRT.3DSOLID XData and its extents from its bounds. Any other entity goes through the
 * base constructor with a transform matrix and is counted once.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObject;
using jalviRen;

namespace PrireTia
{
    public class ItemCount : ItemSegment
    {

        /// <summary>
        /// Count is not set here and stays 0. Extents2d is the bounding box with Z dropped from
        /// both corners, and Bounds.Value throws if the solid has no extents.
        /// </summary>
        public ItemCount(Solid3d s)
        {
            //đồng bộ hóa theo xdata của Solid3D.
            this.ReadSimpleProperties(s.GetXDataForApplication("MIVELIA.BRT.3DSOLID"));
            this.Solid3d = s;
            this.Extents3d = s.Bounds.Value;
            this.Extents2d = new Extents3d(this.Extents3d.MinPoint.NoZ(), this.Extents3d.MaxPoint.NoZ());
        }
        /// <summary>
        /// Extents2d takes cv.Bounds as is, without applying m3d.
        /// </summary>
        public ItemCount(Entity cv, Matrix3d m3d) : base(cv, m3d)
        {
            this.Count = 1;
            this.Extents2d = cv.Bounds.Value;
        }

        public Autodesk.AutoCAD.DatabaseServices.Solid3d Solid3d { get; set; }
        public Extents3d Extents2d { get; set; }
        public Extents3d Extents3d { get; set; }
        public int Count { get; set; }
        public double Volumn { get; set; }
        public double Length { get; set; }
        public double Height { get; set; }
        public double Width { get; set; }
        public double Thinkess { get; set; }
     }
}
