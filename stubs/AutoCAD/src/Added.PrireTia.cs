// A plain stand-in for AutoCAD's .NET API, written for this project: members that 012_PrireTia calls and the
// rest of the stand-in lacks.
using System.Collections.Generic;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public static class MlineStyleElementsPrireTia
    {
        /// <summary>MlineStyle.Elements.Add(element, checkIfExists): a second element of the same offset is not added when checked.</summary>
        public static int Add(this List<MlineStyleElement> elements, MlineStyleElement e, bool checkIfExists)
        {
            if (checkIfExists) { var i = elements.FindIndex(x => x.Offset == e.Offset); if (i >= 0) return i; }
            elements.Add(e);
            return elements.Count - 1;
        }
    }
}
