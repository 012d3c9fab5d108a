/*
 * Builds a two-tab palette set holding the plotting panel and the drawing-list panel, and ties its
 * visibility to document manager events. It hides when no drawing is open and comes back as it was
 * when one is. The visible state is saved before a document deactivates or closes, and restored
 * when another becomes current or is created.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows;
using lorlaVik;

namespace EVVEFEN
{
    public class DPTPaletteSet : PaletteSet
    {
        private void jj(object s, DocumentCollectionEventArgs e)
        {
            // A null current document means none is open, so the palette hides without overwriting
            // the saved state.
            Visible = e.Document == null ? false : wasVisible;
        }

        private void jk(object s, DocumentCollectionEventArgs e)
        {
            Visible = wasVisible;
        }

        private void jl(object s, DocumentCollectionEventArgs e)
        {
            wasVisible = Visible;
        }

        /// <summary>
        /// Static, so the saved state is shared by every instance and by all four handlers; it
        /// starts false.
        /// </summary>
        static bool wasVisible;
        public DPTPaletteSet() : base("🅱 In nhanh - Danh mục bản vẽ 🅱 | sxCAD", "PLA_SXCAD", new Guid("{DF210F30-E1D0-4239-A6D3-E4C41CB71337}"))
        {
            Style = PaletteSetStyles.ShowAutoHideButton |
                    PaletteSetStyles.ShowCloseButton |
                    PaletteSetStyles.ShowPropertiesMenu;
            MinimumSize = new System.Drawing.Size(200, 550);
            AddVisual(Defs.Vie() ? "IN NHANH 🖨" : "🖨 Plotting", MyCommands._D2PMain);
            AddVisual("DANH MỤC BẢN VẼ", AutoToc.MyCommands._AutoTOC);
            // Ẩn Palette khi không có bản vẽ đang mở mà vẫn hiện khi có bản vẽ đang mở
            DocumentCollection docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
            docs.DocumentBecameCurrent += jj;

            docs.DocumentCreated += jk;

            docs.DocumentToBeDeactivated += jl;

            docs.DocumentToBeDestroyed += (s, e) =>
            {
                wasVisible = Visible;
                if (docs.Count == 1) Visible = false; // this indicates that the last document is being closed.
            };
        }

        public List<System.Windows.Controls.UserControl> UserControls;
    }
}
