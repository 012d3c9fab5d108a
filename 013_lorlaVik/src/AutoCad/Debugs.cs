namespace lorlaVik.AutoCad
{
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.AutoCAD.Windows.Data;
    using Autodesk.AutoCAD.Colors;

    /// <summary>
    /// A extension class to manage functions related to debugging drawing entities.
    /// </summary>
    public static class Debugs
    {
        /// <summary>
        /// Markups an entity using a given color index and application name for debugging purposes.
        /// </summary>
        /// <param name="ent">The entity to be markup.</param>
        /// <param name="clindex">The color index to be used for markup. Defaults to 1.</param>
        /// <param name="appname">The application name to be used for debugging. Defaults to an empty string.</param>
        /// <param name="objs">The objects to be saved as extended data. Defaults to null.</param>
        public static void MarkupOnDebug(this Entity ent, short clindex = 1, string appname = "", params object[] objs)
        {
            // The marking only runs when EDs.notdevelop is false. Otherwise the entity is left
            // untouched.
            if (!EDs.notdevelop)
            {
                if (ent is Dimension dimension)
                {
                    // A dimension's text colour is set on its own, because ColorIndex alone does
                    // not recolour dimension text.
                    dimension.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, clindex);
                }
                ent.ColorIndex = clindex;
                // Xdata is written only when both an app name and objects are given.
                if (appname != "" && objs != null) ent.AddXdata(appname, objs);
            }
        }

        /// <summary>
        /// Emphasizes the frame of an entity using a given color index and application name for debugging purposes.
        /// </summary>
        /// <param name="ent">The entity to be emphasized.</param>
        /// <param name="clindex">The color index to be used for emphasis. Defaults to 1.</param>
        public static void FrameOnDebug(this Entity ent, short clindex = 1, string appname = "", params object[] objs)
        {
            // Entities without bounds get no frame. The rectangle drawn follows the extents, so
            // for rotated objects it is axis-aligned.
            if (!EDs.notdevelop)
                if (ent.Bounds.HasValue)
                {
                    var curve = ent.Bounds.Value.FromExtents();
                    curve.ColorIndex = clindex;
                    // The frame is a new entity added to the drawing; the entity being framed is
                    // not changed.
                    SS.ToDatabase(curve);
                }
        }
    }
}
