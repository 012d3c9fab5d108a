/*
 * Draws AutoCAD entities on a WPF Canvas and turns AutoCAD colors into WPF brushes. Object ids,
 * entity collections and block references are all exploded down to lines, circles and arcs, which
 * the per-shape methods add as aliased WPF shapes. Each shape mirrors Y against the canvas
 * ActualHeight, since drawing Y grows upward and canvas Y grows downward, so the canvas must
 * already be laid out. lhColor wraps an ACI index, an RGB color or an entity's color into an
 * index, a key and a brush, and an extension applies a registry-stored color to an entity.
 */
using Autodesk.AutoCAD.ApplicationServices;

using Autodesk.AutoCAD.Colors;

using Autodesk.AutoCAD.DatabaseServices;

using Autodesk.AutoCAD.Geometry;

using Autodesk.AutoCAD.GraphicsInterface;

using Autodesk.AutoCAD.Runtime;

using System;


using System.Windows;

using System.Windows.Controls;

using System.Windows.Media;

using System.Windows.Shapes;

namespace lorlaVik.AutoCad

{
/// <summary>
/// Unless the collection overload rescales them first, drawing units map one to one onto canvas
/// pixels.
/// </summary>
public static class CanvasExtensions
    {
		///<summary>Краска по индексу цвета (ColorIndex)</summary>
        ///<category>CanvasExtensions</category>
        public static System.Windows.Media.SolidColorBrush ConvertToBrush(this int p) => new System.Windows.Media.SolidColorBrush(Paints.FromIndex(p, p));
		///<summary>Вывести линииюю в Canvas</summary>
        ///<category>CanvasExtensions</category>
        public static void DrawInLine(this Canvas cv, Autodesk.AutoCAD.DatabaseServices.Line ln, SolidColorBrush br, double thickness) => cv.DrawInLine(ln.StartPoint.X, ln.StartPoint.Y, ln.EndPoint.X, ln.EndPoint.Y, br, thickness);
		///<summary>Вывести линию в Canvas</summary>
        ///<category>CanvasExtensions</category>
        public static void DrawInLine(this System.Windows.Controls.Canvas cv, double x1, double y1, double x2, double y2, System.Windows.Media.SolidColorBrush br, double thickness)
        {
            // The height is read once and every Y is mirrored against it; e.g. with ActualHeight
            // 300, a drawing point at y = 0 lands at canvas Y 300, the bottom edge, and y = 300
            // lands at the top.
            double ckh = cv.ActualHeight;
            var line = new System.Windows.Shapes.Line()
            {
                Stroke = br,
                X1 = x1,
                Y1 = ckh - y1,
                X2 = x2,
                Y2 = ckh - y2,
                StrokeThickness = thickness,
                SnapsToDevicePixels = true
            };

            // Aliased edges together with SnapsToDevicePixels keep thin strokes on whole pixels
            // instead of blurring them across two.
            RenderOptions.SetEdgeMode(line, EdgeMode.Aliased);

            // Shapes are appended, so repeated calls accumulate; Draw is the only method here that
            // clears the canvas first.
            cv.Children.Add(line);
        }

		///<summary>Вывести круг или эллипс в Canvas</summary>
        ///<category>CanvasExtensions</category>
        public static void DrawEllipse(this System.Windows.Controls.Canvas cv, DBObject d, System.Windows.Media.SolidColorBrush br, double thickness)
        {
            // Only a Circle is drawn, with its diameter as both width and height; any other
            // object, ellipses included, adds nothing.
            if (d is Autodesk.AutoCAD.DatabaseServices.Circle c) cv.DrawEllipse(c.Center.X, c.Center.Y, c.Radius * 2, c.Radius * 2, br, thickness);
        }
		///<summary>Вывести круг или эллипс в Canvas</summary>
        ///<category>CanvasExtensions</category>
        public static void DrawEllipse(this Canvas cv, double x1, double y1, double h0, double w0, SolidColorBrush br, double thickness)
        {
            double ckh = cv.ActualHeight;

            var line = new System.Windows.Shapes.Ellipse()
            {
                Stroke = br,
                Height = h0,
                Width = w0
            };
            // Canvas positions the ellipse by its top-left corner, so half the size is subtracted
            // from the centre; e.g. centre (50, 50), diameter 20 and canvas height 200 give Left
            // 40 and Top 200 − 50 − 10 = 140.
            System.Windows.Controls.Canvas.SetLeft(line, x1 - 0.5 * w0);
            System.Windows.Controls.Canvas.SetTop(line, ckh - y1 - 0.5 * h0);
            line.StrokeThickness = thickness;
            line.SnapsToDevicePixels = true;
            RenderOptions.SetEdgeMode(line, EdgeMode.Aliased);
            cv.Children.Add(line);
        }

		///<summary>Вывести дугу в Canvas</summary>
        ///<category>CanvasExtensions</category>
        public static void DrawArc(this System.Windows.Controls.Canvas cv, Autodesk.AutoCAD.DatabaseServices.Arc a, System.Windows.Media.SolidColorBrush br, double thickness)
        {
            double ckh = cv.ActualHeight;
            PathFigure pf = new PathFigure();
            // Start and end points are mirrored the same way as line ends, and WPF rebuilds the
            // curve from them plus the radius, the sweep and the large-arc flag.
            pf.StartPoint = new System.Windows.Point(a.StartPoint.X, ckh - a.StartPoint.Y);
            // An arc longer than half its circle sweeps more than 180°, so WPF must take the large
            // solution; e.g. radius 10 and length 40 exceed π·10 ≈ 31.4. AutoCAD arcs run
            // counterclockwise, and mirroring Y makes that a clockwise sweep on screen.
            ArcSegment asg = new ArcSegment()
            {
                Point = new System.Windows.Point(a.EndPoint.X, ckh - a.EndPoint.Y),
                Size = new System.Windows.Size(a.Radius, a.Radius),
                IsLargeArc = a.Length > Math.PI * a.Radius,
                SweepDirection = SweepDirection.Clockwise
            };
            asg.RotationAngle = a.StartAngle - a.EndAngle;

            // The segment is nested in a figure, a figure collection and a path geometry, the
            // structure a WPF Path expects in Data.
            PathSegmentCollection psc = new PathSegmentCollection();
            psc.Add(asg);
            pf.Segments = psc;
            PathFigureCollection pfc = new PathFigureCollection();
            pfc.Add(pf);
            var pg = new PathGeometry();
            pg.Figures = pfc;
            var line = new System.Windows.Shapes.Path();
            line.Stroke = br;
            line.StrokeThickness = thickness;
            line.SnapsToDevicePixels = true;

            RenderOptions.SetEdgeMode(line, EdgeMode.Aliased);

            line.Data = pg;
            cv.Children.Add(line);
        }

        /// <summary>
        /// The passed reference itself is moved and scaled, so the caller sees its new position and
        /// scale afterwards. Its exploded parts are drawn with scale 1 and no fitting, so (x, y) is
        /// used directly as canvas coordinates.
        /// </summary>
        public static void DrawInLine(this Canvas cv, double x, double y, BlockReference br, double thickness, double scale = 1.0)
        {
            var br0 = new DBObjectCollection();
            // The displacement runs from the current insertion point to (x, y), so the scaling on
            // the next line is centred on the new position.
            br.TransformBy(Matrix3d.Displacement(br.Position.GetVectorTo(new Point3d(x, y, 0))));
            br.TransformBy(Matrix3d.Scaling(scale, br.Position));
            br.Explode(br0);
            DrawInLine(cv, br0, thickness, 1, false);
        }
        /// <summary>
        /// By default the collection is scaled and centred to fill the canvas; scale0 is drawing
        /// units per pixel and takes effect only when it is non-zero and fit is false.
        /// </summary>
        public static void DrawInLine(this Canvas cv, DBObjectCollection dbs0, double thickness, double scale0 = 0.0, bool fit = true)
        {
            var ext = dbs0.GetExtents();
            var w12 = cv.ActualWidth;
            var h12 = cv.ActualHeight;
            double w0, h0;
            double minxy;
            // Nothing is drawn when the canvas is not laid out or the extents have zero width or
            // height, which also prevents division by zero below; a single horizontal or vertical
            // line on its own therefore never appears.
            if (h12 is double ch && ch != 0 && w12 is double cw && cw != 0 && ext.MaxPoint.Y - ext.MinPoint.Y is double y1 && y1 != 0 && (w0 = ext.MaxPoint.X - ext.MinPoint.X) != 0)
            {
                minxy = scale0;
                if (minxy == 0 || fit)
                {
                    // The larger units-per-pixel ratio makes the limiting side fill the canvas;
                    // e.g. extents of 400 × 100 on a 200 × 200 canvas give max(0.5, 2) = 2.
                    minxy = Math.Max(y1 / ch, w0 / cw);
                    if (minxy <= 0) minxy = 1;
                }
                var mx1 = Matrix3d.Scaling(1 / minxy, ext.MinPoint);
                // The side with room to spare is centred: in the example, 400/200 is not below
                // 100/200, so MinPoint moves to (0, 0.5·(200 − 100/2)) = (0, 75), and the 200 × 50
                // result spans Y 75 to 125.
                var mx2 = Matrix3d.Displacement(ext.MinPoint.GetVectorTo(w0 / cw < y1 / ch ? new Point3d(0.5 * (cw - w0 / minxy), 0, 0) : new Point3d(0, 0.5 * (ch - y1 / minxy), 0)));
                var dbc = dbs0.Explode();
                foreach (DBObject dbo0 in dbc)
                {
                    if (dbo0 is not Entity e0) continue;
                    // Scaling has to come before the displacement, because mx2 was computed for
                    // the scaled size anchored at MinPoint. Scaling is skipped when the factor is
                    // exactly 1, and without fit nothing is moved.
                    if (minxy != 1) e0.TransformBy(mx1);
                    if (fit) e0.TransformBy(mx2);
                    // A second explode breaks pieces such as polylines into lines and arcs; only
                    // lines, circles and arcs are drawn, and any other type is skipped.
                    var dbc0 = e0.Explode();
                    foreach (DBObject dbo in dbc0)
                    {
                        if (dbo is not Entity e) continue;
                        var br = SolidBrush(e);
                        // Each piece gets its own brush from its color and layer, so one block can
                        // draw in several colors.
                        if (dbo is Autodesk.AutoCAD.DatabaseServices.Line ln) cv.DrawInLine(ln, br, thickness);
                        else if (dbo is Autodesk.AutoCAD.DatabaseServices.Circle c) cv.DrawEllipse(c, br, thickness);
                        else if (dbo is Autodesk.AutoCAD.DatabaseServices.Arc a) cv.DrawArc(a, br, thickness);
                    }
                }
            }
        }

        /// <summary>
        /// Passes the entity's color index and its layer's color index together to
        /// Paints.FromIndex.
        /// </summary>
        public static SolidColorBrush SolidBrush (this Entity e)
        {
            int linecol = Tbls.LayerColorIndex(e);
            var brush = new System.Windows.Media.SolidColorBrush(Paints.FromIndex(e.ColorIndex, linecol));
            return brush;
        }

        /// <summary>
        /// The named layer's index is used for both arguments.
        /// </summary>
        public static SolidColorBrush SolidBrush(string layer)
        {
            int linecol = Tbls.LayerColorIndex(layer);
            var brush = new System.Windows.Media.SolidColorBrush(Paints.FromIndex(linecol, linecol));
            return brush;
        }
        public static SolidColorBrush SolidBrush(this int layerindex)
        {
            var brush = new System.Windows.Media.SolidColorBrush(Paints.FromIndex(layerindex, layerindex));
            return brush;
        }

        /// <summary>
        /// Maps 256 to ByLayer, 0 to ByBlock, 1–7 to the basic color names and any other value to
        /// "Color n"; e.g. 42 yields "Color 42". lhColor uses this text as its Key.
        /// </summary>
        public static string ColorName (int i)
        {
            string ColorName = i.ToString();
            switch (i)
            {
                case 256: ColorName = "ByLayer"; break;
                case 0: ColorName = "ByBlock"; break;
                case 1: ColorName = "Red"; break;
                case 2: ColorName = "Yellow"; break;
                case 3: ColorName = "Green"; break;
                case 4: ColorName = "Cyan"; break;
                case 5: ColorName = "Blue"; break;
                case 6: ColorName = "Magenta"; break;
                case 7: ColorName = "White"; break;
                default: ColorName = "Color " + i.ToString(); break;
            }
            return ColorName;
        }

        public static void Draw(this System.Windows.Controls.Canvas cv, ObjectIdCollection ids)
        {
            // An empty set returns before clearing, so the previous drawing stays on the canvas.
            if (ids.Count == 0) return;
            cv.Children.Clear();
            var db = HostApplicationServices.WorkingDatabase;
            // ToDBS and the drawing both run inside a transaction on the working database, which
            // is committed once drawing finishes.
            using (var t = db.TransactionManager.StartTransaction())
            {
                var dbc = ids.ToDBS();
                // Thickness 1 with the default scale0 and fit, so the selection is scaled and
                // centred to fill the canvas.
                cv.DrawInLine(dbc, 1);
                t.Commit();
            }
        }
    }






    /// <summary>
    /// Describes one color as an ACI index (ColorIndex 0–256, with 1000 marking an RGB color), a
    /// display Key and a WPF brush held in Value.
    /// </summary>
    public class lhColor
    {
        #region PROPERTIES...
        ///<summary>True, если указан ColorIndex</summary>
        ///<category>Характеристики зависимости</category>
        public bool IsByAci { get; set; }

        ///<summary>Индекс цвета AutoCAD, 256 соответствует ByLayer, 0 - ByBlock</summary>
        ///<category>Характеристики зависимости</category>
        public int ColorIndex { get; set; }
        /// <summary>
        /// Like ColorIndex, but ByLayer is stored as -1; RGB colors use 1000.
        /// </summary>
        public int ShortIndex { get; set; }

        ///<summary>Ключ при добавлении в словарь по умолчанию равен имени
        ///цвета в AutoLISP</summary>
        ///<category>Характеристики зависимости</category>
        public string Key { get; set; }

        ///<summary>Само значение цвета может быть любое, по умолчанию - объект Brush, но может быть объект Color
        ///или основного значения, используемый для создания цвета</summary>
        ///<category>Характеристики зависимости</category>
        public object Value { get; set; }

        /// <summary>
        /// Set only by the entity constructor.
        /// </summary>
        public Autodesk.AutoCAD.Colors.Color Color { get; set; }
        /// <summary>
        /// Filled only for RGB colors and left at 0 for ACI colors.
        /// </summary>
        public byte R { get; set; }
        public byte G { get; set; }
        public byte B { get; set; }
        

        #endregion PROPERTIES

        #region CONSTRUCTORS...
        public lhColor()
		{
            Initial();
		}

        /// <summary>
        /// Indices outside 0–256 keep the ByLayer defaults from Initial.
        /// </summary>
        public lhColor(int clidx)
        {
            Initial();
            if (clidx >= 0 && clidx <= 256)
            {
                IsByAci = true;
                ColorIndex = clidx;
                ShortIndex = clidx == 256 ? -1 : clidx;
                Key = CanvasExtensions.ColorName(ColorIndex);
                // ByBlock and ByLayer have no fixed color of their own, so their swatch is plain
                // white.
                Value = clidx == 0 || clidx == 256 ? Brushes.White : CanvasExtensions.SolidBrush(ColorIndex);
                // Index 7 shows as black or white depending on the background, so its swatch is
                // split: both gradient stops at 0.5 give a hard black/white edge, and the 45°
                // rotation about the centre makes that edge diagonal.
                if (clidx == 7)
                {
                    var brush = new LinearGradientBrush();
                    brush.StartPoint = new Point(0.5, 0);
                    brush.EndPoint = new Point(0.5, 1);
                    brush.GradientStops.Add(new GradientStop(Colors.Black, 0.5));
                    brush.GradientStops.Add(new GradientStop(Colors.White, 0.5));
                    brush.RelativeTransform = new RotateTransform(45, 0.5, 0.5);
                    Value = brush;
                }
            }

        }
		///<summary>Конструктор ключа из данных для ключа, значения и индекса цвета AutoCAD</summary>
        ///<category>Конструкторы</category>
        public lhColor(string key, object value, int clind)
        {
            Initial();
            Key = key;
            Value = value;
            ColorIndex = clind;
            ShortIndex = clind;
        }

        public lhColor(string XEstring)
        {
            Initial();
            if (IsByAci)
            {
                if (ColorIndex >= 0 && ColorIndex <= 256) Value = CanvasExtensions.SolidBrush(ColorIndex);
            }
            else
            {
                Value = new SolidColorBrush(System.Windows.Media.Color.FromRgb(R, G, B));
            }
        }
        /// <summary>
        /// RGB colors get ColorIndex and ShortIndex 1000, outside the 0–256 ACI range; e.g.
        /// 255,128,0 gives Key "255,128,0".
        /// </summary>
        public lhColor(Autodesk.AutoCAD.Colors.Color Color)
        {
            Initial();
            Key = Color.Red.ToString() + "," + Color.Green.ToString() + "," + Color.Blue.ToString();
            IsByAci = false;
            R = Color.Red;
            G = Color.Green;
            B = Color.Blue;
            ColorIndex = 1000;
            ShortIndex = 1000;
            Value = new SolidColorBrush(System.Windows.Media.Color.FromRgb(Color.Red, Color.Green, Color.Blue));
		}
        public lhColor(Entity ent)
        {
            Initial();
            Color = ent.Color;
            // This overwrites the IsByAci = true set by Initial, so the branches below follow the
            // entity's own color method.
            IsByAci = Color.IsByAci;
            if (IsByAci)
            {
                short clind = Color.ColorIndex;
                // Same mapping as the index constructor, including the split swatch for index 7.
                if (clind >= 0 && clind <= 256)
                {
                    ColorIndex = clind;
                    ShortIndex = clind == 256 ? -1 : clind;
                    Key = CanvasExtensions.ColorName(ColorIndex);
                    Value = clind == 0 || clind == 256 ? Brushes.White : CanvasExtensions.SolidBrush(ColorIndex);
                    if (clind == 7)
                    {
                        var brush = new LinearGradientBrush();
                        brush.StartPoint = new Point(0.5, 0);
                        brush.EndPoint = new Point(0.5, 1);
                        brush.GradientStops.Add(new GradientStop(Colors.Black, 0.5));
                        brush.GradientStops.Add(new GradientStop(Colors.White, 0.5));
                        brush.RelativeTransform = new RotateTransform(45, 0.5, 0.5);
                        Value = brush;
                    }
                }
            }
            else if (Color.IsByLayer)
            {
                // ByLayer and ByBlock are normalised to 256 and 0, so Key reads "ByLayer" or
                // "ByBlock".
                ColorIndex = 256;
                ShortIndex = Color.ColorIndex == 256 ? -1 : Color.ColorIndex;
                Key = CanvasExtensions.ColorName(ColorIndex);
                Value = Color.ColorIndex == 0 || Color.ColorIndex == 256 ? Brushes.White : CanvasExtensions.SolidBrush(ColorIndex);
            }
            else if (Color.IsByBlock)
            {
                ColorIndex = 0;
                ShortIndex = Color.ColorIndex == 256 ? -1 : Color.ColorIndex;
                Key = CanvasExtensions.ColorName(ColorIndex);
                Value = Color.ColorIndex == 0 || Color.ColorIndex == 256 ? Brushes.White : CanvasExtensions.SolidBrush(ColorIndex);
            }
            else
            {
                // Any other color method ends up here and is treated as an RGB color with index
                // 1000.
                Key = Color.Red.ToString() + "," + Color.Green.ToString() + "," + Color.Blue.ToString();
                R = Color.Red;
                G = Color.Green;
                B = Color.Blue;
                ColorIndex = 1000;
                ShortIndex = 1000;
                Value = new SolidColorBrush(System.Windows.Media.Color.FromRgb(Color.Red, Color.Green, Color.Blue));
            }
        }

		///<summary>Инициализатор данных присоединяемого списка свойств при создании</summary>
        ///<category>Конструкторы и инициализаторы</category>
        private void Initial()
		{
            // The defaults describe ByLayer with a white swatch; each constructor calls this first
            // and then overrides what it knows.
            IsByAci = true;
            ColorIndex = 256;
            ShortIndex = -1;
            Value = Brushes.White;
        }
   
        /// <summary>
        /// The parameterless constructor never sets Key, so ToString returns null for such objects.
        /// </summary>
        public override string ToString() => Key;

        #endregion CONSTRUCTORS
    }

    public static class lhColorExtensions
    {
        /// <summary>
        /// Applies a registry-stored color to the entity: an ACI result sets ColorIndex, and
        /// anything else sets a true color from R, G and B. An empty string leaves the entity
        /// unchanged.
        /// </summary>
        public static void SetColorFromRegistry (this Entity ent, string kpath, string kname)
        {
            string col = Regs.Get<string>(kpath, kname);
            if (col !="")
            {
                var mycol = new lhColor(col);
                // Index 1000 and any other index outside 0–256 fail this check and take the RGB
                // branch.
                if (mycol.IsByAci && mycol.ColorIndex >= 0 && mycol.ColorIndex <= 256) ent.ColorIndex = mycol.ColorIndex;
                else ent.Color = Autodesk.AutoCAD.Colors.Color.FromRgb (mycol.R, mycol.G, mycol.B);
            }
        }
    }
}
