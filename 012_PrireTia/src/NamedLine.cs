using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using jalviRen;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PrireTia
{
    /// <summary>
    /// NamedLine.
    /// </summary>
    public class NamedLine
    {



        public ItemType ItemType { get; set; }
        public Point3d Start { get; set; }
        public Point3d End { get; set; }
        public Point3d Middle { get; set; }

        /// <summary>
        /// 2A, B, 3, C...
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Auto.
        /// </summary>
        public Guid Guid { get; set; }

        public int Index { get; set; }
        public int ID { get; set; }

        /// <summary>
        /// elevation: Cao trinh tang (FFL), Cao do tuyet doi.
        /// </summary>
        public double Elevation { get; set; }
        public double Length { get; set; }

        public List<Point3d> Coordinates { get; set; }
        public string CurveType { get; set; } = "Line";
        public string Note { get; set; }

        public System.Windows.Media.SolidColorBrush IndicatedColor { get; set; }

        public double H { get; set; } = 0;
        public NamedLine()
        {
            Guid = Guid.NewGuid();
        }

        /// <summary>
        /// Đọc từ Database. nếu Same thì ko cần matrix 3d.
        /// </summary>
        /// <param name="name"></param>
        /// <param name="cv"></param>
        public NamedLine(string name, Curve cv)
        {


            Name = name;
            ID = Name.GetIncrement().ToInt();
            Guid = Guid.NewGuid();
            Start = cv.StartPoint;
            End = cv.EndPoint;
            Length = cv.Length();
        }

        /// <summary>
        /// Biến đổi matrix 3D.
        /// </summary>
        /// <param name="cv"></param>
        /// <param name="m3d"></param>
        /// <param name="name"></param>
        public NamedLine(Curve cv, Database db, string name = "") : this(cv, Matrix3d.Identity, name) { }

        public NamedLine(Curve cv, Matrix3d m3d, string name = "")
        {
            Name = name;
            ID = Name.GetIncrement().ToInt();
            Guid = Guid.NewGuid();
            // Every vertex is moved into the target space; Start and End are the first and last of
            // them.
            Coordinates = cv.Coordinates().Select(x => x.TransformBy(m3d)).ToList();
            Start = Coordinates.First();
            End = Coordinates.Last();
            // Length is measured on the curve before the transform, so a scaling m3d leaves it
            // unscaled.
            Length = cv.Length();
            // The middle is the point at parameter ratio .5, transformed like the vertices.
            Middle = cv.MidPoint(.5).TransformBy(m3d);
            // The type name, for example "Line" or "Polyline", replaces the default "Line".
            CurveType = cv.GetType().Name; 

        }
        public override string ToString()
        {
            return this.ToXE().ToString();
        }

    }
}
