using System.Collections.Generic;
using System.Linq;

namespace CutSteelResultReporter
{
    /// <summary>
    /// A bar: a stock length with the pieces cut from it (Cuts), or one piece of a bar list. count is how many
    /// such bars, or how many such pieces one bar gives.
    /// </summary>
    public class Plank
    {
        /// <summary>Bar diameters (mm) as they are made, thinnest first.</summary>
        public static List<double> ListDiameters { get; set; } = new List<double> { 6, 8, 10, 12, 14, 16, 18, 20, 22, 25, 28, 32, 36, 40 };

        public Plank(double plankLength, double diameter)
        {
            this.plankLength = plankLength;
            this.diameter = diameter;
            realDiameter = diameter;
        }

        public string Name { get; set; } = "";
        public int count { get; set; } = 1;
        public double plankLength { get; set; }
        public double realLength { get; set; }
        public double deltaLength { get; set; }
        public double diameter { get; set; }
        public double realDiameter { get; set; }
        public double wasted { get; set; }
        public PlankType PlankType { get; set; } = PlankType.Normal;
        public List<Plank> Cuts { get; set; } = new List<Plank>();

        public int TotalCount => count;
        public int realCount => count;
        public string CutInfor => ToString();

        /// <summary>Length of the bar not yet taken by its cuts.</summary>
        public double lengthRem() => plankLength - Cuts.Sum(x => x.plankLength * x.count);

        /// <summary>Takes a copy of the piece from this bar, so the caller may mark the piece itself as used.</summary>
        public void Cut(Plank piece) => Cuts.Add(new Plank(piece.plankLength, piece.diameter)
        {
            Name = piece.Name, count = piece.count, realLength = piece.realLength, deltaLength = piece.deltaLength, PlankType = piece.PlankType
        });

        /// <summary>"[name] count x length", the form PlankExts.GetName and GetCount read back.</summary>
        public override string ToString() => $"[{Name}] {count} x {plankLength:0.##}";
    }
}
