/*
 * Stores points in the registry as three double values named kname+"X", kname+"Y" and kname+"Z". A
 * collection stores its count under kname and point i under kname+i. For example, two points under
 * "P" give "P"=2, then "P0X", "P0Y", "P0Z", "P1X", "P1Y" and "P1Z". GetPTS reads the count first
 * and then each point through Get.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik
{
    public static partial class Regs
    {
        public static Point3d Get(string path, string kname)
        {

            Point3d value = new Point3d(0, 0, 0);

            ModifyRegistry ModReg = new ModifyRegistry(path);
            // A missing coordinate is written as 0 before reading. An absent point therefore comes
            // back as the origin, and the origin is saved.
            if (ModReg.Readobject(kname + "X") == null) ModReg.Write(kname + "X", value.X);
            if (ModReg.Readobject(kname + "Y") == null) ModReg.Write(kname + "Y", value.Y);
            if (ModReg.Readobject(kname + "Z") == null) ModReg.Write(kname + "Z", value.Z);
            return new Point3d(Maths.CDouble(ModReg.Readobject(kname + "X")),
                Maths.CDouble(ModReg.Readobject(kname + "Y")),
                Maths.CDouble(ModReg.Readobject(kname + "Z")));
        }

        public static Point3dCollection GetPTS(string path, string kname)
        {

            Point3dCollection value = new Point3dCollection();
            int number = Regs.Get<int>(path, kname, -1);
            // A count below 1, including the fallback of -1 when nothing is stored, gives an empty
            // collection.
            if (number < 1) return value;

            for (int i = 0; i < number; i++)
                value.Add(Get(path, kname + i.ToString()));
            return value;
        }


        public static void Set(string path, string kname, Point3d value)
        {
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(kname + "X", value.X);
            ModReg.Write(kname + "Y", value.Y);
            ModReg.Write(kname + "Z", value.Z);
        }
        /// <summary>
        /// Values left over from an earlier, longer collection are not removed, but GetPTS reads no
        /// further than the count written here.
        /// </summary>
        public static void Set(string path, string kname, Point3dCollection pts)
        {
            ModifyRegistry ModReg = new ModifyRegistry(path);
            int i = 0;
            ModReg.Write(kname, pts.Count);
            foreach (Point3d value in pts)
            {
                ModReg.Write(kname + i.ToString() + "X", value.X);
                ModReg.Write(kname + i.ToString() + "Y", value.Y);
                ModReg.Write(kname + i.ToString() + "Z", value.Z);
                i++;
            }
        }


    }
}
