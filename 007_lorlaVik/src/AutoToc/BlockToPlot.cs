/*
 * Describes one plot entry. Only the members without JsonIgnore (alignment, file path, plot flags,
 * tab order, view, layout name and RealExtents3d) go into JSON. Geometry, AutoCAD objects and the
 * existence counters are runtime-only. Curve links the Alignment text to Extents3d in both
 * directions.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.Common;
using Newtonsoft.Json;
using System.Collections.Generic;
using Autodesk.AutoCAD.PlottingServices;

using acct = lorlaVik.AutoCad.Utils.CDTreeview.acct;
using ACSettings = lorlaVik.AutoCad.Settings;

namespace AutoToc
{
    public class BlockToPlot
    {
        [JsonIgnore]
        public FindWhat FindWhat;

        public string Alignment { get; set; }
        public string FilePath { get; set; }
        public bool PlotLayout { get; set; } = true;
        public bool PlotModel { get; set; } = false;
        public bool IsMain { get; set; } = false;

        [JsonIgnore]
        public int PlotOrder { get; set; }

        [JsonIgnore] public double RowCenterY { get; set; }
        [JsonIgnore] public double ColumnCenterX { get; set; }

        [JsonIgnore] public WDRegion WDRegion { get; set; }
        [JsonIgnore] public WDSave WDSave { get; set; }
        [JsonIgnore] public Extents3d Extents3d { get; set; }
        [JsonIgnore] public BlockReference BlockReference { get; set; }
        [JsonIgnore] public List<(Entity, ObjectId)> Atts { get; set; }
        /// <summary>
        /// Has no JsonIgnore, so serialization calls it; gives empty extents when BlockReference is null.
        /// </summary>
        public Extents3d RealExtents3d => BlockReference == null ? new Extents3d() : BlockReference.GetRealExtents3d();



        [JsonIgnore]
        public Curve Curve
        {
            // Alignment is trimmed before comparing. "Vertical" gives a line from min to max,
            // "Horizontal" gives one from max to min, and blank or any other text gives null. Each
            // read builds a new Line.
            get
            {
                if (string.IsNullOrWhiteSpace(Alignment)) { return null; }
                else if (Alignment.Trim() == "Vertical") { return new Line(Extents3d.MinPoint, Extents3d.MaxPoint); }
                else if (Alignment.Trim() == "Horizontal") { return new Line(Extents3d.MaxPoint, Extents3d.MinPoint); }
                else { return null; }
            }
            set
            {
                // Only the curve's geometric extents are kept, and the curve itself is discarded;
                // a null value throws here.
                Extents3d e = new(value.GeometricExtents.MinPoint, value.GeometricExtents.MaxPoint);
                Extents3d = e;
            }
        }

        [JsonIgnore] public bool Compare { get; set; } = false;
        public int TabOrder { get; set; }

        [JsonIgnore] public int IndexInAll { get; set; }

        /// <summary>
        /// These counters start at zero and are never serialized.
        /// </summary>
        [JsonIgnore] public int CountLayout { get; set; } = 0;
        [JsonIgnore] public int CountFile { get; set; } = 0;
        [JsonIgnore] public int CountAll { get; set; } = 0;
        [JsonIgnore] public bool LayoutExists { get; set; } = false;
        [JsonIgnore] public bool FileExists { get; set; } = false;

        /// <summary>
        /// Serialized as an ObjectId. ViewName converts it to text and parses it back with
        /// ToObjectId, which removes parentheses, reads the rest as hexadecimal and yields
        /// ObjectId.Null on failure.
        /// </summary>
        public ObjectId View { get; set; }
        [JsonIgnore] public string ViewName { get => View.ToString(); set => View = value.ToObjectId(); }
        [JsonIgnore] public ObjectId Layout { get; set; }
        public string LayoutName { get; set; }
    }
}
