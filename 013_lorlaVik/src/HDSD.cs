/*
 * Declares an internal class whose only member is a public constructor that takes no arguments and
 * does nothing.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Colors;
using System.Data.SqlClient;
using System.Windows.Forms;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik
{
    internal class HDSD
    {
        public HDSD()
        { }
    }
}
