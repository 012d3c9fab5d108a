/*
 * Holds one family symbol's properties, serialized to XML by ToString. ItemType is found by
 * matching CategoryName against the supported types' category names.
 */
using System.Collections.Generic;
using System.Linq;
using lorlaVik.AutoCad;

namespace PrireTia
{
    public class FamilySymbolItem
    {
        public List<string> Types { get; set; } = null;

        public List<ParameterItem> ParameterItems { get; set; } = null;

    public string CategoryName { get; set; } = null;

    public string Name { get; set; } = null;

    public string FamilyName { get; set; } = null;

    public string Id { get; set; } = null;

    public bool Export { get; set; }

    /// <summary>
    /// When no supported type matches, this gives the default ItemType value.
    /// </summary>
    public ItemType ItemType => ItemBase.SupportItemType.FirstOrDefault(x => x.CategoryName() == CategoryName);

    public override string ToString() => XmlIOs.ToXE(this).ToString();
}
}
