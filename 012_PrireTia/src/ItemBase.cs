/*
 * Describes one structural item, such as a column, beam, floor or wall, tied to an AutoCAD object.
 * It keeps the item's size parameters, elevations and base levels, plus a reference to the
 * DBObject. The item is stored as the XML text of ToString in an extension-dictionary Xrecord
 * under a key name. Read looks that record up, fills this instance from the XML, then records the
 * object and its id. Static lists give the supported types with their XData and category names,
 * and the default naming patterns. The extension class turns a pattern like [Level][Name]_[B]x[H]
 * into a Revit type name by putting in the item's property values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using static lorlaVik.AutoCad.XmlExtensions;
using static lorlaVik.AutoCad.XmlIOs;
using static lorlaVik.AutoCad.XdataExtensions;
using static lorlaVik.ListExtensions;
using static lorlaVik.Regs;
using lorlaVik.AutoCad;

namespace PrireTia
{
    public class ItemBase
    {
        public const string SupportObjects = "*LINE,HATCH,CIRCLE,REGION";

        /// <summary>
        /// Grid and Level are not in this list; ItemTypeModel.HasValue adds them separately.
        /// </summary>
        public static List<ItemType> SupportItemType = new List<ItemType>() { ItemType.Column, ItemType.Beam, ItemType.Floor, ItemType.Wall, ItemType.Foundation, ItemType.GenericModel, ItemType.Door, ItemType.Opening
                , ItemType.StoryPosition};

        /// <summary>
        /// These static fields are declared after SupportItemType, so it is already initialized
        /// when they run and both lists follow its order. For example, Column gives XName
        /// "MIVELIA.BRT.Column" and category "Structural Columns".
        /// </summary>
        public static List<string> SupportXname = SupportItemType.Select(x => x.XName()).ToList();
        public static List<string> SupportCategory = SupportItemType.Select(x => x.CategoryName()).ToList();

        /// <summary>
        /// The first pattern of each list is the default used by CurrentFamilyNameStyle. Only six
        /// types have entries, so indexing with Door, Opening or StoryPosition throws
        /// KeyNotFoundException.
        /// </summary>
        public static Dictionary<ItemType, List<string>> DefaultNameSettings = new Dictionary<ItemType, List<string>>(){
                    {ItemType.Column, new List<string>(){ "[Level][Name]_[B]x[H]", "[Level][Name]" } },
                    {ItemType.Beam, new List<string>(){ "[Level][Name]_[B]x[H]", "[Level][Name]" } },
                    {ItemType.Floor, new List<string>(){ "[Name]_[H]", "[Level][Name]_H", "[Level][Name]" } },
                    {ItemType.Foundation, new List<string>(){ "[Level][Name]_[B]", "[Level][Name]" } },
                    {ItemType.GenericModel, new List<string>(){ "[Level][Name]", "[Name]" } },
                    {ItemType.Wall, new List<string>(){ "[Level][Name]", "[Name]" } }
                    };

        public static List<string> Params = new List<string>() { "NONE", "", "B", "H", "D", "d", "T", "tw", "tf", "Be" };
        public static List<string> ContentList = new List<string>() { "ObjectId", "ItemType", "BaseLevels", "Name", "FamilyName", "Note", "Dimension", "Z1", "Z2", "B", "H", "D", "d", "T", "tw", "tf", "Be" };
        public static string MyAppName = Defs.SOLID;
        /// <summary>
        /// These are the property names GetRevitTypeName looks for as [Name]-style placeholders. A
        /// placeholder that is not listed, such as [Z1], stays in the text unreplaced.
        /// </summary>
        public static List<string> MasterContentList = new List<string>() { "Index", "ItemType", "BaseLevels", "Name", "FamilyName", "Dimension", "B", "H", "D", "d", "T", "tw", "tf", "Be" };

        public Autodesk.AutoCAD.DatabaseServices.DBObject DBObject;

        /// <summary>
        /// 251, 130,...
        /// </summary>
        public int Index { get; set; }

        /// <summary>
        /// Column, Beam,...
        /// </summary>
        public string Group { get; set; }

        public string Category { get; set; }
        public ItemType ItemType { get; set; }
        public string Material { get; set; }
        public string Name { get; set; }
        public string Note { get; set; }
        public string Status { get; set; }
        public double B { get; set; }
        public double H { get; set; }
        public double T { get; set; }
        public double D { get; set; }
        public double d { get; set; }
        public double X1 { get; set; }
        public double X2 { get; set; }
        public double Y1 { get; set; }
        public double Y2 { get; set; }

        /// <summary>
        /// Elevation Of item: San thi la mat tren, Nen thi la mat tren.
        /// </summary>
        public double Z1 { get; set; }

        /// <summary>
        /// Z1 in column is topElevation. Z2 is baseElevation.//cot va sat; mat tren cung; dam thi la mat duoi.
        /// </summary>
        public double Z2 { get; set; }

        /// <summary>
        /// Name of Profile of Item.
        /// </summary>
        public string Dimension { get; set; }

        /// <summary>
        /// Base Level.
        /// </summary>
        public string BaseLevel { get; set; }

        /// <summary>
        /// Joins the resolved levels with "|". For example, BaseLevel "L1,L2" with no BaseLevels
        /// list gives "L1|L2".
        /// </summary>
        public string BaseLevelList => GetBaseLevels.Join("|");

        public List<string> BaseLevels { get; set; }
        /// <summary>
        /// An explicit BaseLevels list wins, even an empty one. Otherwise BaseLevel is split on
        /// ",", "/" or "|" with empty parts dropped, and a null BaseLevel yields the single entry
        /// "All".
        /// </summary>
        public List<string> GetBaseLevels => BaseLevels ?? (BaseLevel ?? "All").Split(new string[] { ",", "/", "|" }, StringSplitOptions.RemoveEmptyEntries).ToList();
        public List<ParameterItem> Parameters { get; set; }
        public string Layer { get; set; }
        /// <summary>
        /// This Objectid is DBObject.Objectid
        /// </summary>
        public ObjectId ObjectId { get; set; }

        /// <summary>
        /// Returns only Z1 when the two values are equal within 0.1, otherwise "Z1,Z2". For
        /// example, "3" and "3.05" give "3", while "3" and "6" give "3,6".
        /// </summary>
        public string Combine(string Z1, string Z2) => Z1.ToDouble(0).Eq(Z2.ToDouble(0), 0.1) ? Z1 : Z1 + "," + Z2;

        /// <summary>
        /// Produces the text that ReadZ12 reads back, so equal elevations are written as one
        /// number.
        /// </summary>
        public string Z12() => Combine(Z1.ToString(3), Z2.ToString(3));
        /// <summary>
        /// A single number sets both Z1 and Z2, because the first and last elements are then the
        /// same. With no numbers, both become 0.
        /// </summary>
        public void ReadZ12(string Z12) { var q = Z12.SplitToDouble(); Z1 = q.FirstOrDefault(); Z2 = q.LastOrDefault(); }
        /// <summary>
        /// With no argument, Dimension is parsed. The first number found goes to B and the last to
        /// H, so a single number such as 400 sets both to 400.
        /// </summary>
        public void ReadBxH(string str = "") { var q = (str == "" ? Dimension : str).SplitToDouble(); B = q.FirstOrDefault(); H = q.LastOrDefault(); }
        #region Hotspot

        public System.Windows.Media.SolidColorBrush IndicatedColor { get; set; }

        #endregion

        /// <summary>
        /// When BackStart is set, the stored Start1 is returned and X1, Y1, Z1 are ignored.
        /// </summary>
        public Autodesk.AutoCAD.Geometry.Point3d Start() => BackStart ? Start1 : new Point3d(X1, Y1, Z1);

        /// <summary>
        /// Y and Z default to 0, so StartFrom(5) gives (5,0,0). BackStart is not touched, so
        /// Start() still returns Start1 while that flag is set.
        /// </summary>
        public void StartFrom(double x1, double y1 = 0, double z1 = 0)

        {
            X1 = x1;
            Y1 = y1;
            Z1 = z1;
        }

        /// <summary>
        /// Mirrors Start(): BackEnd selects End1 over X2, Y2, Z2.
        /// </summary>
        public Autodesk.AutoCAD.Geometry.Point3d End() => BackEnd ? End1 : new Point3d(X2, Y2, Z2);

        public ItemBase()
        {
            ItemType = ItemType.Unknown;
        }

        /// <summary>
        /// Fills the item from the Xrecord with key name on the given object.
        /// </summary>
        public ItemBase(DBObject db, string name) { Read(db, name); }

        public bool BackStart = false;
        public bool BackEnd = false;

        public Autodesk.AutoCAD.Geometry.Point3d Start1 = Point3d.Origin;
        public Autodesk.AutoCAD.Geometry.Point3d End1 = Point3d.Origin;

        /// <summary>
        /// The key is the runtime type name, so a subclass saves under its own name and must be
        /// read back with that same name.
        /// </summary>
        private void SaveTo(DBObject db)
        {
            db.SetXDictionaryXrecordData(GetType().Name, new TypedValue[] { new TypedValue((int)DxfCode.ExtendedDataAsciiString, ToString()) });
        }

        /// <summary>
        /// The object is opened read-only in a transaction that is disposed without commit.
        /// DBObject keeps the reference opened there, and that transaction has ended when this
        /// method returns.
        /// </summary>
        public void Read(ObjectId id, string Name)
        {
            using (Transaction tr = id.Database.TransactionManager.StartTransaction())
            {
                var cv = tr.GetObject(id, OpenMode.ForRead);
                this.DBObject = cv;
                this.Read(cv, Name);
            }
            this.ObjectId = id;
        }

        /// <summary>
        /// Only the first value of the record is parsed. A missing record or empty text leaves the
        /// properties as they were, but DBObject and ObjectId are updated in every case.
        /// </summary>
        public void Read(DBObject cv, string Name)
        {
            var rb = cv.GetXDictionaryXrecordData(Name);
            if (rb != null)
            {
                var str = rb.AsArray()[0].Value.ToString();
                if (str != "")
                {
                    this.ReadXML<ItemBase>(str);
                }
            }
            DBObject = cv;
            this.ObjectId = cv.ObjectId;
        }

        /// <summary>
        /// Revit code use this.
        /// </summary>
        public string RevitTypeName => this.GetRevitTypeName(BaseLevel);

        /// <summary>
        /// This XML text is what SaveTo stores and what Read parses back.
        /// </summary>
        public override string ToString() => this.ToXE().ToString();

        public double tw { get; set; }
        public double tf { get; set; }
        public double Be { get; set; }

        #region Methods

        /// <summary>
        /// Copies all size fields and the Dimension text. Name, levels and elevations are not
        /// copied.
        /// </summary>
        public void CopyDimensionTo(ItemSegment seg)
        {
            seg.B = B;
            seg.H = H;
            seg.T = T;
            seg.Be = Be;
            seg.tw = tw;
            seg.tf = tf;
            seg.D = D;
            seg.d = d;
            seg.Dimension = Dimension;
        }
        #endregion
    }

    #region Extensions

    internal static class ItemBaseExtensions
    {
        /// <summary>
        /// For example, Beam gives "MIVELIA.BRT.Beam"; XNameToIemtype does the reverse.
        /// </summary>
        public static string XName(this ItemType xt) => "MIVELIA.BRT." + xt.ToString();

        /// <summary>
        /// The prefix is removed wherever it occurs before parsing, and text that is not an
        /// ItemType name gives Unknown.
        /// </summary>
        public static ItemType XNameToIemtype(this string str) => str.Replace("MIVELIA.BRT.", "").ToEnum<ItemType>(ItemType.Unknown);

        /// <summary>
        /// Reads the pattern stored under MIVELIA\BR with a key such as FamilyNameStyleBeam. It
        /// falls back to the type's first default pattern, so it throws for types that have no
        /// DefaultNameSettings entry.
        /// </summary>
        public static string CurrentFamilyNameStyle(this ItemType ip) => Get("MIVELIA\\BR", ip.kpathFamilyNameStyle(), ItemBase.DefaultNameSettings[ip].FirstOrDefault());

        //You must interpret level in revit;
        public static string kpathFamilyNameStyle(this ItemType ip) => "FamilyNameStyle" + ip.ToString();

        /// <summary>
        /// Takes the stored pattern, using "[Level][Name]" when none is stored or it is empty. It
        /// first puts in the base level after Rem("fl"), then each [Property] from
        /// MasterContentList. Doubles print with at most one decimal. For example, level text L2,
        /// name C1, B 300 and H 600 turn "[Level][Name]_[B]x[H]" into "L2C1_300x600". Null
        /// properties leave their placeholder in place.
        /// </summary>
        public static string GetRevitTypeName(this ItemBase ib, string at_baselevel)
        {
            var q = Regs.Get<string>("MIVELIA\\BR", "FamilyNameStyle" + ib.ItemType.ToString(), "[Level][Name]");
            if (q == "") q = "[Level][Name]";
            var khoangpl = (at_baselevel ?? "").Rem("fl");
            q = q.Replace("[Level]", khoangpl);

            foreach (var e in ItemBase.MasterContentList)
            {
                if (q.Contains("[" + e + "]"))
                {
                    var i = ib.GetProperty(e);
                    if (i == null) continue;
                    q = q.Replace("[" + e + "]", i is double d ? d.ToString("0.#") : i.ToString());
                }
            }
            return q;
        }

        /// <summary>
        /// Maps item types to Revit category names; types without a case, such as Opening, return
        /// their enum name.
        /// </summary>
        public static string CategoryName(this ItemType dvt)
        {
            switch (dvt)
            {
                case ItemType.Column: return "Structural Columns";
                case ItemType.Beam: return "Structural Framing";
                case ItemType.Foundation: return "Structural Foundations";
                case ItemType.GenericModel: return "Generic Models";
                case ItemType.Floor: return "Floors";
                case ItemType.Door: return "Doors";
                case ItemType.Wall: return "Walls";
                case ItemType.StoryPosition: return "Position";
                default:
                    return dvt.ToString();
            }
        }

        /// <summary>
        /// Gives the image file base name used in ItemTypeModel's image paths.
        /// </summary>
        public static string ImageExchange(this ItemType dvt)
        {
            switch (dvt)
            {
                case ItemType.Foundation: return "Isolated";
                case ItemType.GenericModel: return "Component";
                default:
                    return dvt.ToString();
            }
        }

        /// <summary>
        /// Vietnamese category labels; StoryPosition and any other type without a case return their
        /// enum name.
        /// </summary>
        public static string CategoryNameVN(this ItemType dvt)
        {
            switch (dvt)
            {
                case ItemType.Column: return "Cột";
                case ItemType.Beam: return "Dầm";
                case ItemType.Foundation: return "Móng";
                case ItemType.GenericModel: return "Mô hình";
                case ItemType.Floor: return "Sàn";
                case ItemType.Wall: return "Tường";
                case ItemType.Door: return "Cửa";
                case ItemType.Opening: return "Lỗ mở";
                default:
                    return dvt.ToString();
            }
        }
    }

    #endregion
}
