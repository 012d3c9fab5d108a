/*
 * A panel block built on Insert. Width, Height and Elevation read dynamic properties by
 * case-insensitive substring match and fall back to fixed numbers. The point, vector and name
 * fields are plain state for callers to fill.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AutoToc;
using lorlaVik.AutoCad.Utils.DXF;
using lorlaVik.Common;
using Newtonsoft.Json;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Panel : Insert
    {
        public bool PositionIsMidPoint;
        public Panel Section;
        public double Width
        {
            // Falls back to 15.16 when no key contains the name. The setter stores under the exact
            // PropertyNameList key in the local dictionary only, not on the block.
            get => GetDynamicProperty<object>(PropertyNameList.Width, 15.16).ToDouble();
            set => DynamicProperties[PropertyNameList.Width] = value;
        }
        public double Height
        {
            get => GetDynamicProperty<object>(PropertyNameList.Height, 6.416).ToDouble();
            set => DynamicProperties[PropertyNameList.Height] = value;
        }
        public double Elevation
        {
            get => GetDynamicProperty<object>(PropertyNameList.Elevation, 0.35).ToDouble();
            set => DynamicProperties[PropertyNameList.Elevation] = value;
        }
        public Point3d MidPoint;
        public Point3d EndPoint;
        public Point3d EndPointUp;
        public Point3d StartPoint;
        public Point3d Pup50;
        public Point3d Pdown50;
        public Vector3d Normal;
        public Vector3d NormalUp;
        public string PanelName;
        public Point3d W1p;
        public Point3d W2p;
        public bool isReversed;

        public Panel() { }
        /// <summary>
        /// Copies only part of what InsertExtensions.ReadInserts reads: attributes, extents,
        /// RealName and LayerId stay at their defaults.
        /// </summary>
        public Panel(BlockReference br)
        {
            BlockReference = br;
            Position = br.Position;
            Layer = br.Layer;
            ObjectId = br.ObjectId;
            Rotation = br.Rotation;
            ScaleFactors = br.ScaleFactors;
            BlockTransform = br.BlockTransform;
            BlockTableRecord = br.BlockTableRecord;
            DynamicProperties = br.DynamicProperties();
            XData = br.XData;
        }
    }
}
