/*
 * Holds one plot target: a window extent, a named view or a layout, plus the DWG path and the two
 * existence flags. BatchPublish checks those flags when plotting from other files.
 */
using System.IO;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik.AutoCad
{
    public class BlockToPlot
    {
        public Extents3d Extents3d { set; get; }
        public string FilePath { get; set; }
        public bool Compare { get; set; }
        public int TabOrder { get; set; }
        public bool LayoutExists {  get; set; }
        public bool FileExists { get; set; }
        public ObjectId View {  get; set; }
        public string ViewName {  get; set; }
        public ObjectId Layout { get; set; }
        public string LayoutName { get; set; }
        /// <summary>
        /// Both flags default to true, so targets built with this constructor are never skipped by
        /// the existence check.
        /// </summary>
        public BlockToPlot()
        {
            LayoutExists = true;
            FileExists = true;
        }
        public BlockToPlot(Extents3d ext, string layoutName, string filepath, int tab, bool compare = false)
        {
            FilePath = filepath;
            LayoutName = layoutName;
            Extents3d = ext;
            Compare = compare;
            TabOrder = tab;
            // FileExists is false for a null or empty path, and otherwise reflects File.Exists at
            // construction time.
            FileExists = (filepath != null && filepath != "" && File.Exists(filepath));
            LayoutExists = true;
        }

        public BlockToPlot(Entity br, Layout lo, string filepath, bool compare = false)
        {
            FilePath = filepath;
            // Bounds.Value throws when the entity has no bounds, so callers must pass an entity
            // that has extents.
            Extents3d = br.Bounds.Value;
            Compare = compare;
            // With a null layout, LayoutName, TabOrder and Layout keep their defaults (null, 0 and
            // ObjectId.Null).
            if (lo != null)
            {
                LayoutName = lo.LayoutName;
                TabOrder = lo.TabOrder;
                Layout = lo.ObjectId;
            }
            LayoutExists = true;
            FileExists = (filepath != null && filepath != "" && File.Exists(filepath));
        }
    }


}
