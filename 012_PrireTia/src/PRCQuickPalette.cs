/*
 * Defines a dockable AutoCAD palette set with a close button that holds one "Item properties"
 * palette showing the shared MyCommands.prcq control.
 */
using Autodesk.AutoCAD.Windows;
using lorlaVik.AutoCad.Controls;
using lorlaVik.Controls;
using System;
using System.Drawing;
using System.Windows.Controls;

namespace PrireTia;

public class PRCQuickPalette : lhPaletteSet
{
    /// <summary>
    /// The fixed GUID gives the palette set the same identity on each creation.
    /// </summary>
    public PRCQuickPalette() : base("🅱 Item properties 🅱 | sxCAD", "BRCQ", new Guid("{3286DC18-FCAB-40BB-AFEB-FBF9C0A70799}"))
    {
        Style = PaletteSetStyles.ShowCloseButton | PaletteSetStyles.UsePaletteNameAsTitleForSingle | PaletteSetStyles.PauseAutoRollupForChildModalDialog;
        MinimumSize = new Size(265, 350);
        PaletteSets.Add(AddVisual("Item properties", MyCommands.prcq));
    }
}
