/*
 * Dockable palette for item properties with a fixed GUID, adding one visual tab per
 * MyCommands.iviewers entry, named by the entry key.
 */
using lorlaVik.AutoCad.Controls;
using System;
using Autodesk.AutoCAD.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace PrireTia
{
    public class PaletteItemView : lhPaletteSet
    {
        public PaletteItemView() : base("🅱 Item properties 🅱 | vallaVan", "BRPIV", new Guid("52B92159-D708-41B1-AADF-F7746A25A695"))
        {
            Style = PaletteSetStyles.ShowPropertiesMenu | PaletteSetStyles.ShowAutoHideButton | PaletteSetStyles.ShowCloseButton;
            MinimumSize = new System.Drawing.Size(768, 1000);
            foreach (var x in MyCommands.iviewers) PaletteSets.Add(AddVisual(x.Key.ToString(), x.Value));
        }
    }
}
