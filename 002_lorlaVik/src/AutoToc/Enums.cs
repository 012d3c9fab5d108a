using System.IO.Packaging;
using System.Windows;
using System.Windows.Forms;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using ApplicationServices = Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Application;
using EVVEFEN;
using lorlaVik.AutoCad;
using lorlaVik;

namespace AutoToc
{
    /// <summary>
    /// Values are set explicitly, so each member keeps its number even if members are reordered.
    /// </summary>
    public enum RegionType
    {
        Detail = 0, // bản vẽ chi tiết
        Section = 1,
        Plan = 2, // Bản vẽ mặt bằng
        All = 3, // tất cả
    }
    /// <summary>
    /// A separate type from EVVEFEN.FindWhat of the same name; the two do not convert implicitly.
    /// </summary>
    public enum FindWhat
    {
        FindAll,
        None,
        Layout,
        View,
        BlockInLayout,
        Files
    }
    public enum SelectObject
    {
        Block,
        Polyline,
        All,
        Unknown,
        Layout,
        View,
        Extents
    }
}
