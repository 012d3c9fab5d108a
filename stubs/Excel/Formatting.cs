// Plain stand-in for Excel's interop (see Excel.csproj): what vallavan's quantity exports (Mat_Bang_Dam ExportKL*,
// XuatDuToanExts) set on the application, borders and fonts. The separators and the standard font are kept
// as the application's settings; border weights and font colours are written into the workbook through ClosedXML.
using System;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }

    public enum XlRgbColor { rgbBlack = 0, rgbRed = 255, rgbBlue = 16711680 }

    public partial class Application
    {
        public bool UseSystemSeparators { get; set; } = true;
        public string DecimalSeparator { get; set; } = ".";
        public string ThousandsSeparator { get; set; } = ",";
        public string StandardFont { get; set; } = "Calibri";
        public double StandardFontSize { get; set; } = 11;
    }

    public partial class Window
    {
        /// <summary>Brings the window to the front: the stand-in has no window to show.</summary>
        public void Activate() { }
    }

    public partial class Border
    {
        private object weight = XlBorderWeight.xlThin;

        /// <summary>Draws the edge or the inner lines of the range at this thickness.</summary>
        public object Weight
        {
            get => weight;
            set
            {
                weight = value;
                switch ((XlBorderWeight)Convert.ToInt32(value))
                {
                    case XlBorderWeight.xlHairline: Apply(XLBorderStyleValues.Hair); break;
                    case XlBorderWeight.xlMedium: Apply(XLBorderStyleValues.Medium); break;
                    case XlBorderWeight.xlThick: Apply(XLBorderStyleValues.Thick); break;
                    default: Apply(XLBorderStyleValues.Thin); break;
                }
            }
        }
    }

    public partial class Font
    {
        /// <summary>The font colour as Excel's BGR number (XlRgbColor).</summary>
        public object Color
        {
            get { var c = font.FontColor; if (c.ColorType != XLColorType.Color) return 0; var k = c.Color; return k.R | k.G << 8 | k.B << 16; }
            set { var n = Convert.ToInt32(value); font.FontColor = XLColor.FromArgb(n & 0xFF, n >> 8 & 0xFF, n >> 16 & 0xFF); }
        }
    }
}
