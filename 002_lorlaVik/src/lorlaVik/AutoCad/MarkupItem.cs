/*
 * Shows temporary markers over the drawing through the TransientManager and takes them away when a
 * command starts. The entity-list constructor fills the marker list. Rectangle adds one bounding
 * polyline per entity that has bounds. Highlight reuses the given entities themselves. Cloud and
 * RoundRectangle add nothing. Draw hooks CommandWillStart and ViewChanged on the active document
 * and adds each marker as a transient. When ClearWhenMode allows it, the command handler calls
 * Clear, which erases and disposes the markers and unhooks both handlers. ClearMarkup clears
 * whatever items the static Markups list holds.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad
{
    public class MarkupItem
    {
        /// <summary>
        /// Shared colour (index 1) given to each Rectangle marker polyline.
        /// </summary>
        public static Color Color = Color.FromColorIndex(ColorMethod.ByAci, 1);
        public static System.Collections.Generic.List<MarkupItem> Markups = new System.Collections.Generic.List<MarkupItem>();
        public System.Collections.Generic.List<string> ClearCommands = new System.Collections.Generic.List<string>();
        /// <summary>
        /// With the default AnyCommand, markers disappear at the start of the next command of any
        /// kind.
        /// </summary>
        public ClearWhen ClearWhenMode = ClearWhen.AnyCommand;
        public MarkupHow MarkupHowMode = MarkupHow.Highlight;
        public TransientDrawingMode TransientDrawingMode = TransientDrawingMode.DirectTopmost;
        /// <summary>
        /// Fraction of VIEWSIZE used as text height by the text constructor.
        /// </summary>
        public double ViewScale = 0.01;
        /// <summary>
        /// A value of -1, or anything at or below 1e-5, switches this bound off in GetScale.
        /// </summary>
        public double MaxScale = -1;
        public double MinScale = -1;
        System.Collections.Generic.List<Entity> m_mrkers = new System.Collections.Generic.List<Entity>();
        /// <summary>
        /// The same collection goes to AddTransient and EraseTransient, so each erase call uses the
        /// same viewport list as its add.
        /// </summary>
        IntegerCollection intColl = new();
        public MarkupItem()
        {
        }
        public MarkupItem(System.Collections.Generic.List<Entity> ents, MarkupHow mkh = MarkupHow.Highlight, TransientDrawingMode transientDrawingMode = TransientDrawingMode.Highlight)
        {
            switch (mkh)
            {
                case MarkupHow.Cloud: break;
                case MarkupHow.RoundRectangle: break;
                case MarkupHow.Rectangle:
                    foreach (var ent in ents)
                    {
                        // Entities without bounds get no rectangle.
                        if (!ent.Bounds.HasValue) continue;
                        var ext = ent.Bounds.Value;
                        Polyline pl = Curves.ToPolyline(ext);
                        pl.Color = MarkupItem.Color;
                        m_mrkers.Add(pl);
                    }
                    break;
                case MarkupHow.Highlight:
                    foreach (var item in ents)
                    {
                        m_mrkers.Add(item);
                        // Set inside the loop, so with an empty list the mode stays DirectTopmost.
                        TransientDrawingMode = transientDrawingMode;
                    }
                    break;
                default:
                    m_mrkers = ents.Clone();
                    break;

            }
            MarkupHowMode = mkh;
        }
        /// <summary>
        /// Each non-blank line of strs becomes a DBText of height sc, stacked downward from the
        /// origin 1.2 * sc apart. Example: VIEWSIZE 500 and vscale 0.01 give sc = 5, so lines sit
        /// at y = 0, -6, -12. Skipped blank lines do not advance the row.
        /// </summary>
        public MarkupItem(Point3d pos, string strs,
            double vscale = 0.01,  //per viewsize
            string sts = "",
            double min = -1,
            double max = -1)
        {
            ViewScale = vscale;
            MaxScale = max;
            MinScale = min;
            var sc = GetScale(vscale);
            var dbs = new System.Collections.Generic.List<Entity>();
            var indx = 0;

            foreach (var s in strs.Split("\n"))
            {
                if (s.Trim() == "")
                {
                    continue;
                }
                var txt = new DBText();
                txt.TextString = s.Trim();
                // Keeps the height positive when VIEWSIZE times vscale comes out zero or tiny.
                txt.Height = System.Math.Max(0.001, sc);
                txt.Position = Point3d.Origin.Move(0, -indx++ * sc * 1.2);
                if (sts != "") txt.SetTextStyle(sts);
                dbs.Add(txt);
            }

            var dbext = dbs.GetExtents();
            if (dbs.Count > 0)
            {
                if (dbext.Width() > 1e-3 && dbext.Height() > 1e-3)
                {
                }
            }

        }

        public bool HasEntity => m_mrkers.Any();

        /// <summary>
        /// Multiplies the VIEWSIZE value by vsscale, then clamps the result into the
        /// MinScale..MaxScale range, ignoring any bound at or below 1e-5. Example: VIEWSIZE 200 and
        /// vsscale 0.01 give 2. With MinScale 5, the result becomes 5.
        /// </summary>
        double GetScale(double vsscale)
        {
            double sc = Sysvar.Double("VIEWSIZE") * vsscale;
            if (MinScale > 1e-5 && sc < MinScale) sc = MinScale;
            if (MaxScale > 1e-5 && sc > MaxScale) sc = MaxScale;
            return sc;
        }

        /// <summary>
        /// Each call subscribes both handlers and adds every marker as a transient. Clear removes
        /// one subscription of each.
        /// </summary>
        public void Draw()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;

            Database db = doc.Database;
            doc.CommandWillStart += doc_CommandWillStart;
            doc.ViewChanged += Doc_ViewChanged;

            foreach (Entity ent in m_mrkers)
                TransientManager.CurrentTransientManager.AddTransient(ent, TransientDrawingMode, 128, intColl);
        }

        private void Doc_ViewChanged(object sender, EventArgs e)
        {
            var sc = GetScale(ViewScale);
        }

        /// <summary>
        /// Specify clears only when the global command name matches an entry of ClearCommands,
        /// ignoring case. Regen clears when the Any("REGEN") check on the name passes. AnyCommand
        /// clears on every command.
        /// </summary>
        private void doc_CommandWillStart(object sender, CommandEventArgs e)
        {
            if ((ClearWhenMode == ClearWhen.Specify && ClearCommands.Any(x => x.ToUpper() == e.GlobalCommandName.ToUpper())) ||
                (ClearWhenMode == ClearWhen.Regen && e.GlobalCommandName.Any("REGEN")) ||
                ClearWhenMode == ClearWhen.AnyCommand)
                Clear();
        }

        public void Clear()
        {
            ClearMarkers();
            Document doc = Application.DocumentManager.MdiActiveDocument;
            doc.CommandWillStart -= doc_CommandWillStart;
            doc.ViewChanged -= Doc_ViewChanged;
        }
        /// <summary>
        /// Disposes every marker. In Highlight mode these are the caller's own entities, so the
        /// caller must not use them after Clear.
        /// </summary>
        void ClearMarkers()
        {
            foreach (Entity ent in m_mrkers)
            {
                TransientManager.CurrentTransientManager.EraseTransient(ent, intColl);
                ent.Dispose();
            }
            m_mrkers.Clear();
        }

        /// <summary>
        /// Clears each item held in Markups, then starts a new, empty list.
        /// </summary>
        public static void ClearMarkup()
        {
            foreach (var markup in Markups)
                markup.Clear();
            Markups = new System.Collections.Generic.List<MarkupItem>();
        }


    }

}
