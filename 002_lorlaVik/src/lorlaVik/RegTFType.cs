/*
 * Format options for lorlaVik.Regs.Get; SortPlotOrder passes YesNo when it reads its sort mode.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;

namespace lorlaVik
{
    public enum RegTFType
    {
        YesNo,
        TrueFalse,
        N01,
        CoKhong,
    }
}
