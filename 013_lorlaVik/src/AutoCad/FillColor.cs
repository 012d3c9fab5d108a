/*
 * Describes one colour entry for display lists and for storage. An entry holds either an AutoCAD
 * colour index (ACI) or an RGB value, a display brush in Value, a name in Key, and flags for
 * category or text-icon rows. Most constructors first apply Initial's ByLayer defaults and then
 * fill in what their source gives, so an out-of-range index keeps those defaults. The extension
 * class reads a stored colour string from the registry, rebuilds an lhColor from it, and applies
 * it to an entity or returns an index.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows;
using lorlaVik.IO;
using Transaction = Autodesk.AutoCAD.DatabaseServices.Transaction;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;
using System.Windows.Input;
using Autodesk.AutoCAD.Runtime;
using System.Windows.Media;
using Color = Autodesk.AutoCAD.Colors.Color;

namespace lorlaVik.AutoCad
{
    public class lhColor
    {
        public bool IsByAci { get; set; }
        public int ColorIndex { get; set; }
        /// <summary>
        /// Matches ColorIndex, except that ByLayer (256) is stored as -1; RGB entries use 1000 in
        /// both.
        /// </summary>
        public int ShortIndex { get; set; }
        public string Key { get; set; } //Name, Key for items
        public object Value { get; set; } //Color, System.Windows Media Brush
        public string TextIcon { get; set; } //Only use for text icon , IsCategory = false
        public System.Windows.Media.SolidColorBrush TextColor { get; set; }
        public bool IsCategory { get; set; }
        public Color Color
        {
            get;
            set;
        }
        public byte R { get; set; }
        public byte G { get; set; }
        public byte B { get; set; }
        public enum InitColor
        {
            Auto,
            BlackWhite,
            Category,
            TextIcon,
            None
        }
        /// <summary>
        /// The parameter named ColorIndex hides the property, so the text-icon and category
        /// branches take their brush from the argument (default 30), leave the property at 0 and
        /// skip Initial. Other choices build a temporary instance and copy its properties onto this
        /// one: Auto gives an image with index int.MaxValue, BlackWhite gives index 7, and None
        /// gives a null value with index -1.
        /// </summary>
        public lhColor(InitColor ic, string key = "Auto", string icon = "-", int ColorIndex = 30)
        {
            if (ic == InitColor.TextIcon)
            {
                TextColor = ColorIndex.SolidBrush();
                TextIcon = icon;
                Key = key;
            }
            else if (ic == InitColor.Category)
            {
                TextColor = ColorIndex.SolidBrush();
                TextIcon = icon;
                Key = key;
                IsCategory = true;
            }
            else
            {
                var l = new lhColor();
                if (ic == InitColor.Auto) l = new lhColor(key, Images.ToImageSource(Properties.Resources.Color), int.MaxValue);
                else if (ic == InitColor.BlackWhite) l = new lhColor(7, key);
                else l = new lhColor(key, null, -1);
                l.CopyPropertiesTo(this);
            }
        }
        public lhColor()
        {
            Initial();
        }
        public lhColor(int clidx, string key = "")
        {
            Initial();
            // An index outside 0..256 returns with Initial's defaults, so 300 leaves index 256,
            // ShortIndex -1 and a white brush, with Key unset.
            if (clidx < 0 || clidx > 256) return;
            IsByAci = true;
            ColorIndex = clidx;
            ShortIndex = clidx == 256 ? -1 : clidx;
            Key = key == "" ? ColorIndex.ColorName() : key;
            // Indices 0 and 256 (ByBlock and ByLayer) have no fixed colour of their own, so they
            // are shown white.
            if (clidx == 0 || clidx == 256) Value = Brushes.White; else Value = ColorIndex.SolidBrush();
            // Index 7 is drawn as a square split diagonally into black and white. Two stops at the
            // same offset 0.5 give a hard edge, and the 45-degree turn about the centre tilts it.
            if (clidx == 7)
            {
                var l = new LinearGradientBrush();
                l.StartPoint = new System.Windows.Point(0.5, 0);
                l.EndPoint = new System.Windows.Point(0.5, 1);
                l.GradientStops.Add(new GradientStop(System.Windows.Media.Colors.Black, 0.5));
                l.GradientStops.Add(new GradientStop(System.Windows.Media.Colors.White, 0.5));
                l.RelativeTransform = new RotateTransform(45.0, 0.5, 0.5);
                Value = l;
            }
        }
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
            // After ReadXML fills the properties, Value is rebuilt from either the index or R, G
            // and B. An out-of-range index keeps the white default.
            XmlIOs.ReadXML(this, XEstring);
            if (IsByAci)
            {
                if (ColorIndex < 0 || ColorIndex > 256) return;
                Value = ColorIndex.SolidBrush();
            }
            else
            {
                Value = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(R, G, B));
            }
        }
        public lhColor(Color Color)
        {
            Initial();
            Key = Color.Red.ToString() + "," + Color.Green.ToString() + "," + Color.Blue.ToString();
            IsByAci = false;
            R = Color.Red;
            G = Color.Green;
            B = Color.Blue;
            // 1000 lies outside the ACI range 0..256 and marks an RGB entry. For example, red 255,
            // green 128 and blue 0 give Key "255,128,0".
            ColorIndex = 1000;
            ShortIndex = 1000;
            Value = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(Color.Red, Color.Green, Color.Blue));
        }
        public lhColor(Entity ent)
        {
            Initial();
            Color = ent.Color;
            IsByAci = Color.IsByAci;
            if (IsByAci)
            {
                var c = Color.ColorIndex;
                if (c < 0 || c > 256) return;
                ColorIndex = c;
                ShortIndex = (int)(c == 256 ? -1 : c);
                Key = ColorIndex.ColorName();
                if (c == 0 || c == 256) Value = Brushes.White; else Value = ColorIndex.SolidBrush();
                if (c == 7)
                {
                    var l = new LinearGradientBrush();
                    l.StartPoint = new System.Windows.Point(0.5, 0);
                    l.EndPoint = new System.Windows.Point(0.5, 1);
                    l.GradientStops.Add(new GradientStop(System.Windows.Media.Colors.Black, 0.5));
                    l.GradientStops.Add(new GradientStop(System.Windows.Media.Colors.White, 0.5));
                    l.RelativeTransform = new RotateTransform(45.0, 0.5, 0.5);
                    Value = l;
                }
            }
            else if (Color.IsByLayer)
            {
                ColorIndex = 256;
                ShortIndex = (int)(Color.ColorIndex == 256 ? -1 : Color.ColorIndex); ;
                Key = ColorIndex.ColorName();
                if (Color.ColorIndex == 0 || Color.ColorIndex == 256) Value = Brushes.White; else Value = ColorIndex.SolidBrush();
            }
            else if (Color.IsByBlock)
            {
                ColorIndex = 0;
                ShortIndex = (int)(Color.ColorIndex == 256 ? -1 : Color.ColorIndex); ;
                Key = ColorIndex.ColorName();
                if (Color.ColorIndex == 0 || Color.ColorIndex == 256) Value = Brushes.White; else Value = ColorIndex.SolidBrush();
            }
            else
            {
                // Any other colour method is treated as a true colour and stored by its RGB parts,
                // as in the Color constructor.
                Key = Color.Red.ToString() + "," + Color.Green.ToString() + "," + Color.Blue.ToString();
                IsByAci = false;
                R = Color.Red;
                G = Color.Green;
                B = Color.Blue;
                ColorIndex = 1000;
                ShortIndex = 1000;
                Value = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(Color.Red, Color.Green, Color.Blue));
            }
        }
        /// <summary>
        /// The defaults describe a ByLayer ACI entry shown white, with Key left unset.
        /// </summary>
        private void Initial()
        {
            IsByAci = true;
            ColorIndex = 256;
            ShortIndex = -1;
            Value = Brushes.White;
        }
        public override string ToString()
        {
            // The text is the XElement built by ToXE with an empty name, not a readable colour
            // name.
            return this.ToXE("").ToString();
        }
    }
    public static class lhColorExtensions
    {
        /// <summary>
        /// An empty registry value leaves the entity unchanged. A stored ACI index in 0..256 sets
        /// ColorIndex; anything else, including an RGB entry, sets a true colour from R, G and B.
        /// </summary>
        public static void SetColorFromRegistry(this Entity ent, string kpath, string kname)
        {
            string st = Regs.Get(kpath, kname, "");
            if (st != "")
            {
                var l = new lhColor(st);
                if (l.IsByAci && l.ColorIndex >= 0 && l.ColorIndex <= 256)
                    ent.ColorIndex = l.ColorIndex;
                else ent.Color = Color.FromRgb(l.R, l.G, l.B);
            }
        }
        /// <summary>
        /// The Profile receiver is not used; it only lets the lookup be called on a profile.
        /// </summary>
        public static int ColorIndexFromRegistry(this BaseObject.Profile v, string kpath, string kname) => ColorIndexFromRegistry(kpath, kname);
        /// <summary>
        /// Returns 256 (ByLayer) when the value is missing or empty, holds an RGB entry, or has an
        /// out-of-range index.
        /// </summary>
        public static int ColorIndexFromRegistry(string kpath, string kname)
        {

            string st = Regs.Get(kpath, kname, "");
            if (st != "")
            {
                var l = new lhColor(st);
                if (l.IsByAci)
                {
                    if (l.ColorIndex >= 0 && l.ColorIndex <= 256) return l.ColorIndex;
                }
            }
            return 256;
        }
    }
}
