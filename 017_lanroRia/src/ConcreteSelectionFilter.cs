/*
 * Limits interactive Revit picking to elements whose category name contains Column, Framing, Floor
 * or Wall, or whose category is doors or windows, and refuses every reference pick.
 */
using System;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB;

namespace lanroRia
{
    /// <summary>
    /// Filtro de seleção para permitir apenas elementos concretos.
    /// </summary>
    public class ConcreteSelectionFilter : ISelectionFilter
    {
        public bool AllowElement(Element elem)
        {
            bool result= false;
            Category category = elem.Category;
            // Elements with no category are rejected.
            if (category != null)
            {
                string categoryName = category.Name; // e.g. "Wall", "Floor", "Structural Column", et
                long categoryId = category.Id.Value;
                // Names are matched by substring, so "Structural Column" passes; doors and windows
                // are matched by category id instead.
                result = categoryName.Contains("Column") || categoryName.Contains("Framing") || categoryName.Contains("Floor") || categoryName.Contains("Wall") || categoryId == (long)BuiltInCategory.OST_Doors;
                result = result || categoryId == (long)BuiltInCategory.OST_Windows;
            }
            return result;
        }

        public bool AllowReference(Reference reference, XYZ position)
        {
            // Faces, edges and points can never be picked.
            return false;
        }
    }

}
