/*
 * Pairs a layer name with an extended-data ResultBuffer.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
namespace lorlaVik.AutoCad.BaseObject;

public class Ent3d
{
    public string Layer { get; set; }
    public ResultBuffer Xdata { get; set; }
}
