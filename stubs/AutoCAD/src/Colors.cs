// A plain stand-in for AutoCAD's .NET API (Colors), written for this project: index and true colours.
using System;

namespace Autodesk.AutoCAD.Colors
{
    public enum ColorMethod { ByLayer = 192, ByBlock = 193, ByColor = 194, ByAci = 195, Foreground = 197, None = 200 }

    public enum TransparencyMethod { ByLayer = 0, ByBlock = 1, ByAlpha = 2 }

    public partial struct EntityColor
    {
        public EntityColor(ColorMethod method, short index) { ColorMethod = method; ColorIndex = index; Red = Green = Blue = 0; }
        public EntityColor(byte r, byte g, byte b) { ColorMethod = ColorMethod.ByColor; ColorIndex = Aci.Nearest(r, g, b); Red = r; Green = g; Blue = b; }
        public ColorMethod ColorMethod { get; }
        public short ColorIndex { get; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
        /// <summary>The index colour's RGB as 0xRRGGBB.</summary>
        public static int LookUpRgb(byte colorIndex) { var c = Aci.ToRgb(colorIndex); return (c.R << 16) | (c.G << 8) | c.B; }
    }

    public partial struct Transparency
    {
        public Transparency(byte alpha) { Alpha = alpha; TransparencyMethod = TransparencyMethod.ByAlpha; }
        public Transparency(TransparencyMethod m) { Alpha = 255; TransparencyMethod = m; }
        public byte Alpha { get; }
        public TransparencyMethod TransparencyMethod { get; }
        public bool IsByLayer => TransparencyMethod == TransparencyMethod.ByLayer;
        public bool IsByBlock => TransparencyMethod == TransparencyMethod.ByBlock;
    }

    public sealed partial class Color : Runtime.RXObject
    {
        private Color(ColorMethod m, short index, byte r, byte g, byte b) { ColorMethod = m; ColorIndex = index; Red = r; Green = g; Blue = b; }
        public ColorMethod ColorMethod { get; }
        public short ColorIndex { get; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
        public string ColorName { get; private set; }
        public bool IsByLayer => ColorMethod == ColorMethod.ByLayer;
        public bool IsByBlock => ColorMethod == ColorMethod.ByBlock;
        public bool IsByAci => ColorMethod == ColorMethod.ByAci;
        public bool IsByColor => ColorMethod == ColorMethod.ByColor;
        public EntityColor EntityColor => IsByColor ? new EntityColor(Red, Green, Blue) : new EntityColor(ColorMethod, ColorIndex);
        public static Color FromColorIndex(ColorMethod m, short index)
        {
            if (m == ColorMethod.ByLayer) index = 256; else if (m == ColorMethod.ByBlock) index = 0;
            var rgb = Aci.ToRgb(index);
            return new Color(m, index, rgb.R, rgb.G, rgb.B);
        }
        public static Color FromRgb(byte r, byte g, byte b) => new Color(ColorMethod.ByColor, Aci.Nearest(r, g, b), r, g, b);
        public static Color FromColor(System.Drawing.Color c) => FromRgb(c.R, c.G, c.B);
        public System.Drawing.Color ColorValue => System.Drawing.Color.FromArgb(Red, Green, Blue);
        public string Description => ToString();
        public override string ToString()
        {
            switch (ColorMethod)
            {
                case ColorMethod.ByLayer: return "BYLAYER";
                case ColorMethod.ByBlock: return "BYBLOCK";
                case ColorMethod.ByColor: return Red + "," + Green + "," + Blue;
                default: return ColorIndex.ToString();
            }
        }
        public override bool Equals(object o) => o is Color c && c.ColorMethod == ColorMethod && c.ColorIndex == ColorIndex && c.Red == Red && c.Green == Green && c.Blue == Blue;
        public override int GetHashCode() => ColorIndex ^ (Red << 8) ^ (Green << 16) ^ (Blue << 24);
        public static bool operator ==(Color a, Color b) => ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);
        public static bool operator !=(Color a, Color b) => !(a == b);
    }

    /// <summary>The AutoCAD Color Index as RGB: the first 9 named colours, greys and an even spread for the rest.</summary>
    internal static partial class Aci
    {
        private static readonly int[] basic = { 0x000000, 0xFF0000, 0xFFFF00, 0x00FF00, 0x00FFFF, 0x0000FF, 0xFF00FF, 0xFFFFFF, 0x808080, 0xC0C0C0 };
        public static System.Drawing.Color ToRgb(int i)
        {
            if (i >= 0 && i <= 9) { var v = basic[i]; return System.Drawing.Color.FromArgb((v >> 16) & 255, (v >> 8) & 255, v & 255); }
            if (i >= 250 && i <= 255) { var g = (int)(51 + (i - 250) * 40.8); return System.Drawing.Color.FromArgb(Math.Min(g, 255), Math.Min(g, 255), Math.Min(g, 255)); }
            if (i < 10 || i > 249) return System.Drawing.Color.White;
            double hue = ((i - 10) / 10) * 15.0; int shade = (i - 10) % 10;
            double val = 1.0 - (shade / 2) * 0.2; double sat = shade % 2 == 0 ? 1.0 : 0.5;
            return Hsv(hue, sat, val);
        }
        /// <summary>The index colour (1-255) nearest to an RGB colour, as a true colour's ColorIndex.</summary>
        public static short Nearest(byte r, byte g, byte b)
        {
            short best = 7; var bestD = int.MaxValue;
            for (short i = 1; i < 256; i++)
            {
                var c = ToRgb(i); var d = (c.R - r) * (c.R - r) + (c.G - g) * (c.G - g) + (c.B - b) * (c.B - b);
                if (d < bestD) { bestD = d; best = i; }
            }
            return best;
        }
        private static System.Drawing.Color Hsv(double h, double s, double v)
        {
            int hi = (int)(h / 60) % 6; double f = h / 60 - Math.Floor(h / 60);
            double p = v * (1 - s), q = v * (1 - f * s), t = v * (1 - (1 - f) * s);
            double r, g, b;
            switch (hi) { case 0: r = v; g = t; b = p; break; case 1: r = q; g = v; b = p; break; case 2: r = p; g = v; b = t; break; case 3: r = p; g = q; b = v; break; case 4: r = t; g = p; b = v; break; default: r = v; g = p; b = q; break; }
            return System.Drawing.Color.FromArgb((int)(r * 255), (int)(g * 255), (int)(b * 255));
        }
    }
}
