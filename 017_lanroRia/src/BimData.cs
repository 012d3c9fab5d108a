using System.Collections.Generic;
using System.Text.Json.Serialization;

namespace lanroRia
{
    /// <summary>
    /// The .srvt model that vallaVan's ExportToRevit writes: grids, levels and elements, lengths in
    /// millimetres. Property names match the JSON keys exactly.
    /// </summary>
    public class BimData
    {
        public List<GridData> Grids { get; set; }
        public List<LevelData> Levels { get; set; }
        public List<ElementData> Elements { get; set; }
    }

    public class GridData
    {
        public string Name { get; set; }
        public double X1 { get; set; }
        public double Y1 { get; set; }
        public double X2 { get; set; }
        public double Y2 { get; set; }
    }

    public class LevelData
    {
        public string Name { get; set; }
        public double Z { get; set; }
    }

    /// <summary>
    /// One Column, Beam, Footing, Wall or Slab; each type fills only the fields it uses. Elements are
    /// read through SafeElementDataConverter.
    /// </summary>
    [JsonConverter(typeof(SafeElementDataConverter))]
    public class ElementData
    {
        public string Type { get; set; }
        public string Name { get; set; }
        public double B { get; set; }
        public double H { get; set; }
        public double L { get; set; }
        public double Z_Length { get; set; }
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        public double X1 { get; set; }
        public double Y1 { get; set; }
        public double X2 { get; set; }
        public double Y2 { get; set; }
        public double Thickness { get; set; }
        public double Height { get; set; }
        public double E { get; set; }
        public List<PointData> Points { get; set; }
        public TaperParamData TaperParams { get; set; }
    }

    public class PointData
    {
        public double X { get; set; }
        public double Y { get; set; }
    }

    public class TaperParamData
    {
        public double B1 { get; set; }
        public double B2 { get; set; }
        public double B3 { get; set; }
        public double L1 { get; set; }
        public double L2 { get; set; }
        public double L3 { get; set; }
        public double H1 { get; set; }
        public double H2 { get; set; }
        public double W { get; set; }
        public double DWx { get; set; }
        public double B { get; set; }
        public double Dx { get; set; }
        public double Hd { get; set; }
    }
}
