// Stand-in for AutoCAD's .NET API (see README): members the vallavan area shop (bar cutting palette, cmd_palettes) calls
// that the rest lacks.
using System.Drawing;

namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class Drawable
    {
        /// <summary>The extents of an entity (Panel_in_place's labels read them through Drawable); null for other objects.</summary>
        public Autodesk.AutoCAD.DatabaseServices.Extents3d? Bounds => (this as Autodesk.AutoCAD.DatabaseServices.Entity)?.Bounds;
    }
}

namespace Autodesk.AutoCAD.Windows
{
    public partial class PaletteSet
    {
        public Size MaximumSize { get => form.MaximumSize; set => form.MaximumSize = value; }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public partial class DocumentDestroyedEventArgs
    {
        /// <summary>The drawing is closed when this is raised, so no document is left.</summary>
        public Document Document => null;
    }
}
