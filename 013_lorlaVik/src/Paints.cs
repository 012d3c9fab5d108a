/*
 * Converts AutoCAD colour indexes to RGB colours for GDI+ and WPF, and wraps System.Drawing calls.
 * The wrappers take double coordinates and cast them to float or int. The int overload of
 * FromIndex calls the short one and copies its channels into a WPF colour.
 */
using Autodesk.AutoCAD.Colors;
using System;
using System.Drawing;
using System.Windows;
using static lorlaVik.AutoCad.EDs;
using Color = System.Drawing.Color;

namespace lorlaVik
{
    public class Paints
    {

        public static System.Windows.Media.Color FromIndex(int p, int layerindex)
        {
            try
            {
                // Any failure returns the default WPF Color value instead of throwing.
                var colr = FromIndex((short)p, (short)layerindex);
                var nr = System.Windows.Media.Color.FromArgb(colr.A, colr.R, colr.G, colr.B);

                return nr;
            }
            catch { return default; }

        }
        public static Color FromIndex(short colIndex, short layerindex = 7)
        {
            // White is the result whenever the lookup throws, and the error is printed through
            // AutoCad.EDs.Princ.
            var clrs = Color.White;
            try
            {
                // Indexes outside 1..255 fall back to layerindex, and if that is also outside the
                // range, to 7.
                if (colIndex <= 0 || colIndex >= 256)
                    colIndex = layerindex;
                if (colIndex <= 0 || colIndex >= 256)
                    colIndex = 7;
                var aci = Convert.ToByte(colIndex);
                var c = EntityColor.LookUpRgb(aci);
                // LookUpRgb returns the colour packed as 0xRRGGBB; 0xFF8000, for instance, unpacks
                // to r 255, g 128, b 0.
                var b = c & 0xff;
                var g = (c & 0xff00) >> 8;
                var r = c >> 16;
                clrs = Color.FromArgb(r, g, b);

            }
            catch (Exception e) { AutoCad.EDs.Princ($"Paints.FromIndex: {e.Message} {colIndex}/{layerindex}"); }
            return clrs;
        }
        public static void Line(System.Drawing.Graphics G, Color col, double x1, double y1, double x2, double y2, double width)
        {
            var drawpen = new System.Drawing.Pen(col, (float)width);
            G.DrawLine(drawpen, (float)x1, (float)y1, (float)x2, (float)y2);
        }
        public static void Rectang(System.Drawing.Graphics G, Color col, double x1, double y1, double x2, double y2, double width)
        {
            // x1,y1 is the top-left corner; width and height are x2 - x1 and y2 - y1.
            G.DrawRectangle(new System.Drawing.Pen(col, (float)width), (float)x1, (float)y1, (float)(x2 - x1), (float)(y2 - y1));
        }
        public static void RectangFill(System.Drawing.Graphics G, Color col, double x1, double y1, double x2, double y2)
        {
            // Coordinates are truncated to int before the rectangle is built.
            Rectangle rect = new System.Drawing.Rectangle((int)x1, (int)y1, (int)(x2 - x1), (int)(y2 - y1));
            G.FillRectangle(new System.Drawing.SolidBrush(col), rect);
        }
        public static void Circle(System.Drawing.Graphics G, Color col, double x1, double y1, double r, double width = 2)
        {
            // x1,y1 is the centre and r the radius; the bounding square spans from centre - r to
            // centre + r.
            G.DrawEllipse(new System.Drawing.Pen(col, (float)width), (float)(x1 - r), (float)(y1 - r), (float)(2 * r), (float)(2 * r));
        }
        public static void CircleFill(System.Drawing.Graphics G, Color col, double x1, double y1, double x2, double y2)
        {
            // Unlike Circle, this takes the two corners of the bounding box, not a centre and
            // radius.
            Rectangle rect = new System.Drawing.Rectangle((int)x1, (int)y1, (int)(x2 - x1), (int)(y2 - y1));
            G.FillEllipse(new System.Drawing.SolidBrush(col), rect);
        }
        public static void String(Graphics G, System.Drawing.Font font, Color col, string s, double x, double y, StringAlignment ali)
        {
            StringFormat s2 = new StringFormat();
            // One StringAlignment sets both axes, so Center centres the text on (x, y) and Near
            // puts its top-left corner there.
            s2.LineAlignment = ali;
            s2.Alignment = ali;
            SolidBrush drawBrush = new SolidBrush(col);
            G.DrawString(s, font, drawBrush, (float)x, (float)y, s2);
        }
        public static void String(Graphics G, double fontsize, Color col, string s, double x, double y, StringAlignment ali)
        {
            // Builds an Arial font at fontsize, measured in points, the Font constructor's default
            // unit.
            Font font = new Font("Arial", (float)fontsize);
            StringFormat s2 = new StringFormat();
            s2.LineAlignment = ali;
            s2.Alignment = ali;
            SolidBrush drawBrush = new SolidBrush(col);
            G.DrawString(s, font, drawBrush, (float)x, (float)y, s2);
        }
    }

}
