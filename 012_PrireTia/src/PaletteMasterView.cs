/*
 * Dockable palette for master management with its own fixed GUID, adding one visual tab per
 * MyCommands.mviewers entry, named by the entry key.
 */
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad.Controls;
using System;
using Autodesk.AutoCAD.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace PrireTia
{
    public class PaletteMasterView : lhPaletteSet
    {
        public PaletteMasterView() : base("🅱 Master manager 🅱 | vallaVan", "BRPMIV", new Guid("0E0CD76B-C357-4EF4-BE04-9A91CB4A8C32"))
        {
            Style = PaletteSetStyles.ShowPropertiesMenu | PaletteSetStyles.ShowAutoHideButton | PaletteSetStyles.ShowCloseButton;
            MinimumSize = new System.Drawing.Size(768, 1000);
            foreach (var x in MyCommands.mviewers) PaletteSets.Add(AddVisual(x.Key.ToString(), x.Value));
        }
    }
}
