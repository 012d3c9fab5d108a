/*
 * Highlights AutoCAD entities as transient graphics and records each markup in MarkupItem.Markups
 * along with its ClearWhen mode.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.GraphicsSystem;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;

namespace AutoToc
{
    public static class MarkupExtensions
    {
        public static void Markup<T>(this T ent, TransientDrawingMode trm = TransientDrawingMode.Highlight, MarkupHow mkh = MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand) where T : Entity
        {
            // A single entity is wrapped in a list and passed to the collection overload.
            ent.ConvertToList().Markup(trm,mkh,clear);

        }
        public static void Markup<T>(this IEnumerable<T> ents, TransientDrawingMode trm = TransientDrawingMode.Highlight, MarkupHow mkh= MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand ) where T : Entity
        {
            MarkupItem markup = new MarkupItem(ents.ToList<Entity>(), mkh, trm);
            markup.ClearWhenMode = clear;
            // The markup is drawn first, then added to the shared list.
            markup.Draw();
            MarkupItem.Markups.Add(markup);
        }
    }
}
