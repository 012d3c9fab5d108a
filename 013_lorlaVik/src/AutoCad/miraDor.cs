/*
 * Holds a named point with text attributes for serialization. The constructor copies the point's
 * coordinates into X, Y and Z, so these match Position only then; setting Position later leaves
 * them unchanged.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace lorlaVik.AutoCad
{
    [Serializable]
    [XmlInclude(typeof(ObjectId))]
    public class miraDor
    {
        public miraDor(Point3d pt, string name, string fcode = "", string stt = "", string location = "")
        {
            Position = pt;
            X = Position.X;
            Y = Position.Y;
            Z = Position.Z;
            Name = name;
            FCODE = fcode;
            STT = stt;
            Location = location;
        }
        public double X { set; get; }
        public double Y { set; get; }
        public double Z { set; get; }
        /// <summary>
        /// Data-contract serialization skips ID; the constructor never sets it, leaving Guid.Empty.
        /// </summary>
        [IgnoreDataMember]
        public Guid ID { get; set; }
        public string Name { get; set; }
        public string STT { get; set; }
        public string FCODE { get; set; }
        public string Location { get; set; }
        public Point3d Position { get; set; }

    }


}
