/*
 * Captures an entity's display style (layer, color index, linetype and line weight). The style is
 * stored as XML in the entity's XData under MIVELIA.BRT.ISO and can be read back later.
 * LineAndPipe adds only its own XML text form.
 */
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik;
using lorlaVik.AutoCad;

namespace PrireTia
{
    public class LineAndPipe:Linestyle
    {
        public LineAndPipe(Entity ent) : base(ent)
        {
          
        }
        public LineAndPipe()
        {

        }
        public override string ToString() => this.ToXE().ToString();
    }
    public class Linestyle
    {
        public string LineWeight { get; set; }
        public string Layer { get; set; }
        public string Linetype { get; set; }
        public int ColorIndex { get; set; }
        public Linestyle()
        {

        }
        /// <summary>
        /// LineWeight is kept as the enum's name text.
        /// </summary>
        public Linestyle(Entity db)
        {
          Layer=  db.Layer;
            ColorIndex = db.RealColorIndex();
            Linetype= db.RealLineType();
            LineWeight = db.LineWeight.ToString();

        }
        public void SaveTo(Entity db)
        {
            db.AddXdata("MIVELIA.BRT.ISO", this.ToString());
        }
        /// <summary>
        /// Index 1 holds the saved text, because index 0 of an application's XData is the
        /// registered application name. When no XData exists, the style keeps the values it already
        /// has.
        /// </summary>
        public void ReadXdata(Entity db)
        {
            var rb = db.GetXDataForApplication("MIVELIA.BRT.ISO");
            if (rb != null)
            {
                this.ReadXML<Linestyle>(rb.AsArray()[1].Value.ToString());
            }
        }
        public override string ToString() => this.ToXE().ToString();

    }
}
