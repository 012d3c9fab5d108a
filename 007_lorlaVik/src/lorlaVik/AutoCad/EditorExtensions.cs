/*
 * Runs the editor's interactive prompt or select-all prompt, with an optional filter, and returns
 * the chosen ids, or an empty collection when the prompt does not end OK.
 */
namespace lorlaVik.AutoCad
{
    public static class EditorExtensions
    {
        public static Editor Current()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            return doc?.Editor;
        }

        public static ObjectIdCollection Select(this Editor ed, SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            PromptSelectionResult psr = ed.GetSelection(sf);
            if (psr.Status != PromptStatus.OK) return new();
            // With ejectOffLayer set, each selected entity on a layer that is off has Visible set
            // to false through BET, but its id stays in the result.
            if(ejectOffLayer)psr.Value.ScanSelectedEntity(d => { if (d.Layer.IsOff()) ed.BET(id => id.SetEntity(d2 => d2.Visible = false), d.ObjectId);});
            return psr.IDS();
        }

        public static ObjectIdCollection GetAll(this Editor ed, SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            PromptSelectionResult psr = ed.SelectAll(sf);
            if (psr.Status != PromptStatus.OK) return new ();
            if(ejectOffLayer)psr.Value.ScanSelectedEntity(d => { if (d.Layer.IsOff()) ed.BET(id => id.SetEntity(d2 => d2.Visible = false), d.ObjectId);});
            return psr.IDS();
        }
    }
}
