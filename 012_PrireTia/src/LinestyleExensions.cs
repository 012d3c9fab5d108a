/*
 * Lets an entity be restyled for a while and later put back: IsoPrepare saves the original style
 * once, then recolors and relayers the entity.
 */
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik.AutoCad;

namespace PrireTia
{
  public static class LinestyleExensions
    {
        /// <summary>
        /// The style is built from the entity first, so without saved XData the current values are
        /// simply applied again.
        /// </summary>
        public static void RestoreLinestyle(this Entity e)
        {
            var style = new Linestyle(e);
            style.ReadXdata(e);
            style.CopyPropertiesTo(e, true);
        }
        public static void IsoPrepare(this Entity e, string layer = "ACSD_KT", int colorindex = 251)
        {
            var style = new Linestyle(e);
            e.ColorIndex = colorindex;
            e.SetLayer(layer);
            // Saving happens only when no such XData exists, so repeated calls keep the first
            // original style rather than the temporary one.
            if (e.GetXDataForApplication("MIVELIA.BRT.ISO") == null) style.SaveTo(e);
        }
    }
}
