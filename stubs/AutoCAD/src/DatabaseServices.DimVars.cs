// A plain stand-in for AutoCAD's .NET API (DatabaseServices: dimension style variables), written for this
// project. A dimension style and each dimension hold the same set of variables.
using Autodesk.AutoCAD.Colors;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DimStyleTableRecord : SymbolTableRecord
    {
        public double Dimasz { get; set; } = 2.5;
        public double Dimcen { get; set; } = 2.5;
        public double Dimdle { get; set; }
        public double Dimdli { get; set; } = 3.75;
        public double Dimexe { get; set; } = 1.25;
        public double Dimexo { get; set; } = 0.625;
        public double Dimgap { get; set; } = 0.625;
        public double Dimlfac { get; set; } = 1;
        public double Dimrnd { get; set; }
        public double Dimscale { get; set; } = 1;
        public double Dimtsz { get; set; }
        public double Dimtxt { get; set; } = 2.5;
        public int Dimaltd { get; set; }
        public int Dimalttd { get; set; }
        public int Dimatfit { get; set; } = 3;
        public int Dimdec { get; set; } = 4;
        public int Dimtad { get; set; }
        public int Dimtdec { get; set; }
        public int Dimtmove { get; set; }
        public int Dimtzin { get; set; }
        public int Dimzin { get; set; }
        public int Dimaltz { get; set; }
        public int Dimalttz { get; set; }
        public bool Dimsah { get; set; }
        public bool Dimsd1 { get; set; }
        public bool Dimsd2 { get; set; }
        public bool Dimse1 { get; set; }
        public bool Dimse2 { get; set; }
        public bool Dimtih { get; set; } = true;
        public bool Dimtix { get; set; }
        public bool Dimtofl { get; set; }
        public bool Dimtoh { get; set; } = true;
        public ObjectId Dimblk { get; set; }
        public ObjectId Dimblk1 { get; set; }
        public ObjectId Dimblk2 { get; set; }
        public ObjectId Dimldrblk { get; set; }
        public ObjectId Dimtxsty { get; set; }
        public Color Dimclrd { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public Color Dimclre { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public Color Dimclrt { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public void CopyFrom(DimStyleTableRecord other) { foreach (var p in typeof(DimStyleTableRecord).GetProperties()) if (p.CanWrite && p.Name.StartsWith("Dim")) p.SetValue(this, p.GetValue(other)); }
    }

    /// <summary>A dimension reads its style's variables until it sets one: then it keeps its own copy (an override).</summary>
    public abstract partial class Dimension
    {
        internal DimStyleTableRecord overrides;
        private DimStyleTableRecord Vars => overrides ?? dimStyleId.obj as DimStyleTableRecord ?? (overrides = new DimStyleTableRecord());
        private DimStyleTableRecord Own { get { if (overrides == null) { overrides = new DimStyleTableRecord(); overrides.CopyFrom(Vars); } return overrides; } }
        public double Dimasz { get => Vars.Dimasz; set => Own.Dimasz = value; }
        public double Dimcen { get => Vars.Dimcen; set => Own.Dimcen = value; }
        public double Dimdle { get => Vars.Dimdle; set => Own.Dimdle = value; }
        public double Dimdli { get => Vars.Dimdli; set => Own.Dimdli = value; }
        public double Dimexe { get => Vars.Dimexe; set => Own.Dimexe = value; }
        public double Dimexo { get => Vars.Dimexo; set => Own.Dimexo = value; }
        public double Dimgap { get => Vars.Dimgap; set => Own.Dimgap = value; }
        public double Dimlfac { get => Vars.Dimlfac; set => Own.Dimlfac = value; }
        public double Dimrnd { get => Vars.Dimrnd; set => Own.Dimrnd = value; }
        public double Dimscale { get => Vars.Dimscale; set => Own.Dimscale = value; }
        public double Dimtsz { get => Vars.Dimtsz; set => Own.Dimtsz = value; }
        public double Dimtxt { get => Vars.Dimtxt; set => Own.Dimtxt = value; }
        public int Dimaltd { get => Vars.Dimaltd; set => Own.Dimaltd = value; }
        public int Dimalttd { get => Vars.Dimalttd; set => Own.Dimalttd = value; }
        public int Dimatfit { get => Vars.Dimatfit; set => Own.Dimatfit = value; }
        public int Dimdec { get => Vars.Dimdec; set => Own.Dimdec = value; }
        public int Dimtad { get => Vars.Dimtad; set => Own.Dimtad = value; }
        public int Dimtdec { get => Vars.Dimtdec; set => Own.Dimtdec = value; }
        public int Dimtmove { get => Vars.Dimtmove; set => Own.Dimtmove = value; }
        public int Dimtzin { get => Vars.Dimtzin; set => Own.Dimtzin = value; }
        public int Dimzin { get => Vars.Dimzin; set => Own.Dimzin = value; }
        public int Dimaltz { get => Vars.Dimaltz; set => Own.Dimaltz = value; }
        public int Dimalttz { get => Vars.Dimalttz; set => Own.Dimalttz = value; }
        public bool Dimsah { get => Vars.Dimsah; set => Own.Dimsah = value; }
        public bool Dimsd1 { get => Vars.Dimsd1; set => Own.Dimsd1 = value; }
        public bool Dimsd2 { get => Vars.Dimsd2; set => Own.Dimsd2 = value; }
        public bool Dimse1 { get => Vars.Dimse1; set => Own.Dimse1 = value; }
        public bool Dimse2 { get => Vars.Dimse2; set => Own.Dimse2 = value; }
        public bool Dimtih { get => Vars.Dimtih; set => Own.Dimtih = value; }
        public bool Dimtix { get => Vars.Dimtix; set => Own.Dimtix = value; }
        public bool Dimtofl { get => Vars.Dimtofl; set => Own.Dimtofl = value; }
        public bool Dimtoh { get => Vars.Dimtoh; set => Own.Dimtoh = value; }
        public ObjectId Dimblk { get => Vars.Dimblk; set => Own.Dimblk = value; }
        public ObjectId Dimblk1 { get => Vars.Dimblk1; set => Own.Dimblk1 = value; }
        public ObjectId Dimblk2 { get => Vars.Dimblk2; set => Own.Dimblk2 = value; }
        public ObjectId Dimldrblk { get => Vars.Dimldrblk; set => Own.Dimldrblk = value; }
        public ObjectId Dimtxsty { get => Vars.Dimtxsty; set => Own.Dimtxsty = value; }
        public Color Dimclrd { get => Vars.Dimclrd; set => Own.Dimclrd = value; }
        public Color Dimclre { get => Vars.Dimclre; set => Own.Dimclre = value; }
        public Color Dimclrt { get => Vars.Dimclrt; set => Own.Dimclrt = value; }
    }
}
