using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using System.Security.Cryptography.X509Certificates;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using static lorlaVik.AutoCad.EDs;

namespace lorlaVik.AutoCad
{
    #region enum

    public enum ClearWhen
    {
        AnyCommand, // khi bắt đầu 1 lệnh thì bắt đầu xóa
        Regen, // Khi bắt đầu 1 command Regen
        Specify, // Cụ thể khi nào chỉ khi nào gọi lệnh clear markup
    }

    /// <summary>
    /// Values follow declaration order, so inserting a shape before Unknown renumbers every later
    /// member.
    /// </summary>
    public enum MarkupHow
    { Rectangle, Cloud, RoundRectangle, Highlight, Offset, Leader, Center, Unknown }

    #endregion

}
