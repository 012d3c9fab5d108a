/*
 * Hosts two WPF panels, one for wall properties and one for door properties, in a dockable AutoCAD
 * palette set whose visibility follows the active document.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;
using System;
using System.Windows.Controls;
using System.Windows;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace GalleRia
{
    class CustomPaletteSet : PaletteSet
    {
        public CustomPaletteSet()
            : base("BK_PALLETE", "BKT", new Guid("{42425FEE-B3FD-4776-8090-DB857E9F7A0E}"))
        {
            {
                Style = PaletteSetStyles.ShowAutoHideButton | PaletteSetStyles.ShowCloseButton | PaletteSetStyles.ShowPropertiesMenu;
                AddVisual("BK_Wall", bktool);
                AddVisual("BK_DOOR", bktoolDoor);

                //Hide/show my visual based on current document & state of visibility when last deactivated
                DocumentCollection docs = Application.DocumentManager;
                // These handlers restore the visibility saved when the previous document was
                // deactivated or closed, so a palette the user closed stays closed after switching
                // drawings; it hides when no document is current.
                docs.DocumentBecameCurrent += (s, e) => Visible = e.Document != null && wasVisible;
                docs.DocumentCreated += (s, e) => Visible = wasVisible;
                docs.DocumentToBeDeactivated += (s, e) => wasVisible = Visible;
                docs.DocumentToBeDestroyed += (s, e) =>
                {
                    wasVisible = Visible;
                    //Explicitly hide on last close, to  prevent unhandled exception (don't know why it happens)
                    if (docs.Count == 1) Visible = false;
                };
            }
        }

        /// <summary>
        /// Public so the command class can read the panels' inputs and fill them from stored wall
        /// data.
        /// </summary>
        public BK_Properties bktool = new BK_Properties();
        public BK_DoorProperties bktoolDoor = new BK_DoorProperties();
        /// <summary>
        /// Static, so every instance shares the saved state, and it starts false.
        /// </summary>
        static bool wasVisible;
    }
}
