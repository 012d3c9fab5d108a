/*
 * Selection helpers for the active drawing's editor. Select prompts the user to pick objects,
 * while GetAll takes every object matching an optional filter without prompting. Both turn the
 * selection set into an ObjectIdCollection through IDS and, by default, pass it through
 * Gets.RejectOnOffLayer before returning it.
 */
using Acap = Autodesk.AutoCAD.Windows;

using AcC = Autodesk.AutoCAD.Colors;
using ACO = Autodesk.AutoCAD.ApplicationServices;
using ACSM = Autodesk.AutoCAD.Geometry;

using AsmR = System.Reflection.Assembly;

using GEO = Autodesk.AutoCAD.Geometry.BoundBlock3d;

using Microsoft.Win32;

namespace lorlaVik.AutoCad
{
    public static class EditorExtensions
    {
        /// <summary>
        /// Refer to 'Autodesk.AutoCAD.EditorInput' Namespace.
        /// Database / Editor / EditorInput / Jig / Runtime (as Autodesk.AutoCAD.Runtime)
        /// 
        /// </summary>
        public static Autodesk.AutoCAD.EditorInput.Editor Current()
        {
            return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
        }

        /// <summary>
        /// A cancelled prompt, or any status other than OK, returns an empty collection rather than
        /// null, so callers can iterate the result without a check. A null sf means no filter.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection Select(this Autodesk.AutoCAD.EditorInput.Editor ed, Autodesk.AutoCAD.EditorInput.SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection entIds = new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();
            Autodesk.AutoCAD.EditorInput.PromptSelectionResult Res = ed.GetSelection(sf);
            if (Res.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            {
                entIds = Res.Value.IDS();
                // 프로그래스바에 그려져 있는 도해데이터가 나타나기 때문에 도면이 뜨지 않는 레이어의 도해는 제거
                if (ejectOffLayer) entIds = Gets.RejectOnOffLayer(entIds);
            }
            return entIds;
        }


        /// <summary>
        /// 도면의 매개체들 선택
        /// </summary>
        /// <returns></returns>
        public static Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetAll(this Autodesk.AutoCAD.EditorInput.Editor ed, Autodesk.AutoCAD.EditorInput.SelectionFilter sf = null, bool ejectOffLayer = true)
        {
            // Works like Select, but SelectAll does not wait for the user. When no object matches,
            // the status is not OK and an empty collection is returned.
            Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection entIds = new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection();

            Autodesk.AutoCAD.EditorInput.PromptSelectionResult Res = ed.SelectAll(sf);
            if (Res.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            {
                entIds = Res.Value.IDS();
                // 프로그래스바에 그려져 있는 도해데이터가 나타나기 때문에 도면이 뜨지 않는 레이어의 도해는 제거
                if (ejectOffLayer) entIds = Gets.RejectOnOffLayer(entIds);
            }
            return entIds;
        }


    }
}
