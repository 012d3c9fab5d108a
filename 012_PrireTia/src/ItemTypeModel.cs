/*
 * Holds one row of an item-type list: a checked state, counts, an optional header and image paths
 * built from the type. A header, when given, replaces the English category name. HasValue tells
 * whether the type is handled: the supported item types plus Grid and Level.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
namespace PrireTia
{
    public class ItemTypeModel
    {
        public ItemType ItemType { get; set; }

        public bool IsChecked { get; set; }
        public string Header { get; set; }
        /// <summary>
        /// A set Header wins; otherwise the English category name is used, so Beam shows
        /// "Structural Framing".
        /// </summary>
        public string Category { get=> Header??ItemType.CategoryName(); }

        public string CategoryVN { get => ItemType.CategoryNameVN(); }
        public int Index { get; set; }
        public int Count { get; set; }
        public int CountError { get; set; }
        /// <summary>
        /// These static instances are shared and mutable, so setting IsChecked or Count on one is
        /// seen by every user of it.
        /// </summary>
        public static ItemTypeModel Grid = new ItemTypeModel(ItemType.Grid);
        public static ItemTypeModel Level = new ItemTypeModel(ItemType.Level);
        public static ItemTypeModel Column = new ItemTypeModel(ItemType.Column);
        public static ItemTypeModel Beam = new ItemTypeModel(ItemType.Beam);
        public static ItemTypeModel Floor = new ItemTypeModel(ItemType.Floor);
        public static ItemTypeModel Foundation = new ItemTypeModel(ItemType.Foundation);
        public static ItemTypeModel GenericModel = new ItemTypeModel(ItemType.GenericModel);
        public ItemTypeModel()
        {

        }
        public ItemTypeModel( ItemType _ItemType, bool _isSelected)
        {
            ItemType = _ItemType;
            IsChecked = _isSelected;
        }
        public ItemTypeModel(ItemType _ItemType)
        {
            ItemType = _ItemType;
        }
        public ItemTypeModel(ItemType _ItemType, int count, string header)
        {
            ItemType = _ItemType;
            Count = count;
            Header = header;
        }
        /// <summary>
        /// Unknown and any type outside SupportItemType, Grid and Level give false.
        /// </summary>
        public bool HasValue { get => ItemBase.SupportItemType.Contains(ItemType) || ItemType == ItemType.Grid || ItemType==ItemType.Level; }

        /// <summary>
        /// Returns the same instance, not a copy.
        /// </summary>
        public ItemTypeModel Value { get => this; }
        public System.Windows.Media.SolidColorBrush IndicatedColor { get; set; }

        /// <summary>
        /// The namespace "PrireTia" becomes "BR Tool" to form the pack URI of this assembly's image
        /// resources.
        /// </summary>
        public string DisplayedImage => "/" + GetType().Namespace.Replace("PrireTia", "BR Tool") + ";component/Resources/01.Revit/Structure/" + ItemType.ImageExchange() + ".png";
        /// <summary>
        /// The assembly name here is fixed, unlike DisplayedImage. For example, Foundation resolves
        /// to Isolated.png.
        /// </summary>
        public string DisplayedImageRevit => "/PrireTiaRevit;component/Resources/01.Revit/Structure/" + ItemType.ImageExchange() + ".png";
        /// <summary>
        /// Builds the same string as DisplayedImageRevit.
        /// </summary>
        public string DisplayedImageURI => "/PrireTiaRevit;component/Resources/01.Revit/Structure/" + ItemType.ImageExchange() + ".png";



    }
}
