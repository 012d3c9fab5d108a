/*
 * One frame or layout to publish, saved with Newtonsoft.Json. File path, plot flags, tab order,
 * view id and layout name are written. The finder, order, row and column centres, extents, counts
 * and existence flags are JsonIgnore, so they come back as defaults after a save and load.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Newtonsoft.Json;
namespace EVVEFEN;

public class BlockToPlot
{
    [JsonIgnore] public FindWhat FindWhat;
    public string FilePath { get; set; }
    public bool PlotLayout { get; set; }
    public bool PlotModel { get; set; }
    [JsonIgnore] public int PlotOrder { get; set; }
    [JsonIgnore] public double RowCenterY { get; set; }
    [JsonIgnore] public double ColumnCenterX { get; set; }
    [JsonIgnore] public Extents3d Extents3d { get; set; }
    [JsonIgnore] public bool Compare { get; set; }
    public int TabOrder { get; set; }
    [JsonIgnore] public int IndexInAll { get; set; }
    public int ViewIndex(List<BlockToPlot> compare)
    {
        return default;
    }
    [JsonIgnore] public int CountLayout { get; set; }
    [JsonIgnore] public int CountFile { get; set; }
    [JsonIgnore] public int CountAll { get; set; }
    [JsonIgnore] public bool LayoutExists { get; set; }
    [JsonIgnore] public bool FileExists { get; set; }
    public ObjectId View { get; set; }
    [JsonIgnore] public string ViewName { get; set; }
    [JsonIgnore] public ObjectId Layout { get; set; }
    public string LayoutName { get; set; }
}
