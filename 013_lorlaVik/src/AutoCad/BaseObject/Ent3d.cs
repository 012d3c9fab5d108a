/*
 * Carries an entity's layer name and its extended data buffer.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Ent3d
    {
        public string Layer { get; set; }
        public ResultBuffer Xdata { get; set; }
    }
}
