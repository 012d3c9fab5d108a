/*
 * Holds the saved model data for the tool as a Profile subclass: grids and levels as named lines,
 * master item segments and family symbols. GetCurrent returns the copy that ReadFromDB produces on
 * Curs.Database. InitList must be called before adding to Grids, Levels, Masters or Families if
 * any of them may still be null.
 */
using System.Collections.Generic;
using lorlaVik.AutoCad.BaseObject;
using static lorlaVik.ListExtensions;
using static lorlaVik.AutoCad.XmlExtensions;
using static lorlaVik.AutoCad.BaseObject.Profile;
using lorlaVik;
using lorlaVik.AutoCad;
using System.Xml.Serialization;
namespace PrireTia
{
    public class BRSave : Profile
    {

        public List<NamedLine> Grids { get; set; }
        public List<NamedLine> Levels { get; set; }
        public static BRSave GetCurrent(Autodesk.AutoCAD.DatabaseServices.Database db = null) => Curs.Database.ReadFromDB();

        /// <summary>
        /// Item Segment of Master Information.
        /// </summary>
        public List<ItemSegment> ISS { get; set; }

        public string Path = "";

        public List<ItemSegment> Masters { get; set; }
        public List<FamilySymbolItem> Families { get; set; }
        /// <summary>
        /// Only lists that are null get replaced, so existing content is kept and calling this
        /// twice changes nothing; ISS is left as it is.
        /// </summary>
        public void InitList()
        {
            if (Grids == null) Grids = new List<NamedLine>();
            if (Levels == null) Levels = new List<NamedLine>();
            if (Masters == null) Masters = new List<ItemSegment>();
            if (Families==null) Families = new List<FamilySymbolItem>(); 
        }
    }
}
