/*
 * Wraps the Editor's interactive selection (GetSelection) and whole-drawing selection (SelectAll),
 * each with an optional filter, and returns the chosen ids as an ObjectIdCollection. Any prompt
 * status other than OK, such as a cancelled prompt, yields an empty collection.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace lorlaVik.AutoCad
{
    public static class EditorExtensions
    {
        public static ObjectIdCollection Select(this Editor ed, SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            ObjectIdCollection ids = new();
            PromptSelectionResult psr = ed.GetSelection(sf);
            if (psr.Status == PromptStatus.OK)
            {
                ids = psr.Value.IDS();
                // With ejectOffLayer true (the default), the ids are passed through
                // Gets.RejectOnOffLayer and its result replaces them; GetAll does the same.
                if(ejectOffLayer) ids = Gets.RejectOnOffLayer(ids);
            }
            return ids;
        }
        public static ObjectIdCollection GetAll(this Editor ed, SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            ObjectIdCollection ids = new();
            PromptSelectionResult psr = ed.SelectAll(sf);
            if (psr.Status == PromptStatus.OK)
            {
                ids = psr.Value.IDS();
                if (ejectOffLayer) ids = Gets.RejectOnOffLayer(ids);
            }
            return ids;
        }

    }
}
