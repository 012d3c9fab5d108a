/*
 * Two Markup overloads, one for a single entity and one for a sequence, both constrained to
 * Entity. They default to the Main transient mode, Highlight, and clearing on any command. As
 * written their bodies are empty, so calls draw nothing.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using static lorlaVik.AutoCad.AcCore;
using lorlaVik.AutoCad;
using lorlaVik;
using lorlaVik.Controls;
using lorlaVik.WinForm;
using lorlaVik.Utilities;

namespace AutoToc;
public static class MarkupExtensions
{
    public static void Markup<T>(this T ent, TransientDrawingMode trm = TransientDrawingMode.Main, MarkupHow mkh = MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand) where T : Entity
    {
    }

    public static void Markup<T>(this IEnumerable<T> ents, TransientDrawingMode trm = TransientDrawingMode.Main, MarkupHow mkh = MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand) where T : Entity
    {
    }
}
