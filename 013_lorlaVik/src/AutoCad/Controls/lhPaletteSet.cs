/*
 * Extends PaletteSet by hooking document manager events in its constructor so that one
 * shown-or-hidden flag carries over from drawing to drawing. It records the last activated palette
 * and maps palette names to positions through PaletteSets. Activating by name works only if
 * PaletteSets lists the palettes in the same order as the set itself.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad.Controls
{
    /// <summary>
    /// Palette set that keeps its own visibility across drawing switches: it stores the state as a
    /// drawing is left or closed and restores it when another becomes current.
    /// </summary>
    public class lhPaletteSet : PaletteSet
    {
        public string CurrentPaletteName => _currentPalette == null ? "" : _currentPalette.Name;

        public List<Palette> PaletteSets = new List<Palette>();

        private Palette _currentPalette = null;

        /// <summary>
        /// Position of the current palette's name in PaletteSets, or -1 when no palette has been
        /// activated or the name is not listed.
        /// </summary>
        public int CurrentPaletteIndex => _currentPalette == null ? -1 : PaletteSets.Select(x=>x.Name).ToList().IndexOf(_currentPalette.Name);

        /// <summary>
        /// Visibility captured when a drawing is deactivated or about to close, and reapplied when
        /// a drawing becomes current or is created.
        /// </summary>
        public bool wasVisible = false;
        public lhPaletteSet(string name, string cmd, Guid toolID) : base(name, cmd, toolID)
        {
            #region Eivents
            Autodesk.AutoCAD.ApplicationServices.DocumentCollection docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
            // When no document becomes current, the set is hidden regardless of the saved flag.
            docs.DocumentBecameCurrent += (object s, DocumentCollectionEventArgs e) => ((Autodesk.AutoCAD.Windows.Window)this).Visible = (e.Document == null) ? false : wasVisible;
            docs.DocumentCreated += (object s, DocumentCollectionEventArgs e) => ((Autodesk.AutoCAD.Windows.Window)this).Visible = wasVisible;
            docs.DocumentToBeDeactivated += (object s, DocumentCollectionEventArgs e) => wasVisible = ((Autodesk.AutoCAD.Windows.Window)this).Visible;
            docs.DocumentToBeDestroyed += (object s, DocumentCollectionEventArgs e) =>
            {
                wasVisible = ((Autodesk.AutoCAD.Windows.Window)this).Visible;
                // The closing drawing is still counted here, so a count of 1 means the last
                // drawing is closing.
                if (docs.Count == 1)
                    ((Autodesk.AutoCAD.Windows.Window)this).Visible = false;
            };
            #endregion
            PaletteActivated += MyPaletteSet_PaletteActivated;
            PaletteSets = new List<Palette>();
        }

        /// <summary>
        /// Attaches the caller's handler to the document manager's DocumentActivated event.
        /// </summary>
        public void AssignDocumentLoaded(DocumentCollectionEventHandler ds)
        {
            Autodesk.AutoCAD.ApplicationServices.DocumentCollection docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
            docs.DocumentActivated += ds;
        }

        private void MyPaletteSet_PaletteActivated(object sender, PaletteActivatedEventArgs e)
        {
            _currentPalette = e.Activated;
        }

        /// <summary>
        /// Hides the base Activate(int) for name arguments. A name not found in PaletteSets passes
        /// -1 to the base call.
        /// </summary>
        public new void Activate(string name) => base.Activate(PaletteSets.Select(x => x.Name).ToList().IndexOf(name));
    }
}
