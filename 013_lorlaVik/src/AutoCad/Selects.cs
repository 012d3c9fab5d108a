/*
 * Wraps the editor's interactive and programmatic selection calls so each returns plain ObjectId
 * lists or collections. When the prompt status is not OK, the result is ObjectId.Null or an empty
 * result. Filters are passed as a flat params array of DXF code and value pairs, which
 * ToSelectionFilter turns into a SelectionFilter. Some overloads then narrow the ids with a
 * predicate or drop ids through RejectOnOffLayer. The parameterless Select and the SelectionFilter
 * overload of SelectSingle use Curs.Editor, so they need an active document.
 */
using System;
using System.Linq;
using System.Collections.Generic;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;

namespace lorlaVik.AutoCad
{

    public static class Selects
    {
        public static List<ObjectId> Select(this Editor ed, params object[] pairs)
        {
            // A null array or one with fewer than two elements means no filter, so the user may
            // pick anything.
            PromptSelectionResult psr = pairs != null && pairs.Length >= 2
                ? ed.GetSelection(pairs.ToSelectionFilter())
                : ed.GetSelection();
            List<ObjectId> ids = new List<ObjectId>();
            if (psr.Status == PromptStatus.OK)
                ids = psr.Value.GetObjectIds().ToList();
            return ids;
        }

        public static ObjectId GetEntity(this Editor ed, string mes = "", string SetRejectMessage = "", params Type[] pairs)
        {
            PromptEntityOptions peo = new PromptEntityOptions(mes != "" && mes != null ? mes : "\nSelect entity: ");
            if (pairs != null && pairs.Any())
            {
                // The reject message is set before any allowed class, as the prompt options
                // require. Sealed types are matched exactly; other types also admit derived
                // classes.
                peo.SetRejectMessage(SetRejectMessage != "" && SetRejectMessage != null ? SetRejectMessage : $"Using {string.Join(", ", pairs.Select(x => x.Name))} only");
                foreach (Type x in pairs)
                    peo.AddAllowedClass(x, x.IsSealed);
            }

            PromptEntityResult per = ed.GetEntity(peo);
            if (per.Status == PromptStatus.OK)
                return per.ObjectId;
            else
                return ObjectId.Null;
        }

        static SelectionFilter ToSelectionFilter(this object[] pairs)
        {
            List<TypedValue> tvs = new List<TypedValue>();
            for (int n = 0; n < pairs.Length - 1; n = n + 2)
            {
                // Code -3 takes no value, so n-- makes the next step advance by one:
                // {0,"LINE",-3,1001,"APP"} gives (0,"LINE"), (-3), (1001,"APP"). A trailing code
                // without a value is dropped. Each code must be boxed as an int or an int-based
                // enum for the cast.
                if ((int)pairs[n] == -3)    //Start of named selection set.
                {
                    tvs.Add(new TypedValue((int)pairs[n]));
                    n--;
                }
                else
                    tvs.Add(new TypedValue((int)pairs[n], pairs[n + 1]));
            }
            return new SelectionFilter(tvs.ToArray());
        }

        public static ObjectId SelectSingle(this Editor ed, params object[] pairs)
        {
            PromptSelectionOptions pso = new PromptSelectionOptions();
            pso.SingleOnly = true;

            PromptSelectionResult psr = pairs != null && pairs.Length > 1
                ? ed.GetSelection(pso, pairs.ToSelectionFilter())
                : ed.GetSelection(pso);
            if (psr.Status == PromptStatus.OK)
                return psr.Value.GetObjectIds().FirstOrDefault();
            else
                return ObjectId.Null;
        }

        /// <summary>
        /// returns object ids by criteria in form of pairs
        /// application: ed.SelectAll(DxfCode.Start, "LWPOLYLINE", DxfCode.Layer, "*L_100");
        /// </summary>
        public static List<ObjectId> SelectAll(this Editor ed, params object[] pairs)
        {
            // Unlike Select, this always builds a filter, so null pairs throw here; no prompt is
            // shown.
            PromptSelectionResult psr = ed.SelectAll(pairs.ToSelectionFilter());
            return psr.IDS().ToList();
        }

        public static List<ObjectId> GetImpiled(this Editor ed)
        {
            PromptSelectionResult psr = ed.SelectImplied();
            return psr.IDS().ToList();
        }

        public static List<ObjectId> SelectCrossingPolygon(this Editor ed, Point3d p1, Point3d p2, params object[] pairs)
        {
            Extents3d e3d = new Extents3d(p1, p1);
            e3d.AddPoint(p2);

            // The two points span a box whose corners are passed as the polygon; a box flat within
            // 0.00001 selects nothing.
            if (e3d.HasWidthHeight(0.00001))
            {
                PromptSelectionResult psr = ed.SelectCrossingPolygon(e3d.CoordinatesFull().ToCollection(), pairs.ToSelectionFilter());
                return psr.IDS().ToList();
            }
            return new List<ObjectId>();
        }

        public static List<ObjectId> SelectCrossingWindow(this Editor ed, Point3d p1, Point3d p2, params object[] pairs)
        {
            // Points closer than 0.001 in XY return an empty list without calling the editor.
            if (p1.Dist2d(p2) > 0.001)
            {
                PromptSelectionResult psr = ed.SelectCrossingWindow(p1, p2, pairs.ToSelectionFilter());
                return psr.IDS().ToList();
            }
            return new List<ObjectId>();
        }

        public static List<ObjectId> SelectCrossingPolygon(this Editor ed, Point3dCollection pts, params object[] pairs)
        {
            if (pts.Count > 3)
            {
                // Needs more than three points. When the polygon is not already closed, the first
                // point is appended to the caller's own collection.
                if (pts.Last(1).Dist2d(pts.First()) > 0.00001)
                    pts.Add(pts.First());
                PromptSelectionResult psr = ed.SelectCrossingPolygon(pts, pairs.ToSelectionFilter());
                return psr.IDS().ToList();
            }
            return new List<ObjectId>();
        }

        /// <summary>
        /// Goes through the collection overload, so its point count and closing rules apply to the
        /// box corners.
        /// </summary>
        public static List<ObjectId> SelectCrossingPolygon(this Editor ed, Extents3d eds, params object[] pairs)
            => ed.SelectCrossingPolygon(eds.CoordinatesFull().ToCollection(), pairs);

        public static List<ObjectId> SelectAll<T>(this Editor ed, Func<T, bool> predicate, params object[] pairs) where T : Entity
        {
            List<ObjectId> ids = ed.SelectAll(pairs);
            // The predicate is applied to the ids through the Where extension.
            return ids.Where(predicate);
        }

        public static List<ObjectId> Select<T>(this Editor ed, Func<T, bool> predicate, params object[] pairs) where T : Entity
        {
            List<ObjectId> ids = ed.Select(pairs);
            return ids.Where(predicate);
        }

        public static ObjectIdCollection SelectSkipOfflayer(this Editor ed, params object[] pairs)
        {
            List<ObjectId> ids = ed.Select(pairs);
            return ids.ToCollection().RejectOnOffLayer();
        }

        public static ObjectIdCollection SelectSingle(SelectionFilter sf, bool ejectOffLayer = true)
        {
            Editor ed = Curs.Editor;

            PromptSelectionOptions pso = new PromptSelectionOptions();
            pso.SingleOnly = true;

            PromptSelectionResult psr = ed.GetSelection(pso, sf);
            if (psr.Status != PromptStatus.OK)
            {
                return new ObjectIdCollection();
            }
            // When ejectOffLayer is true, the ids are passed through RejectOnOffLayer.
            return ejectOffLayer ? psr.IDS().RejectOnOffLayer() : psr.IDS(); ;
        }

        public static ObjectIdCollection Select(bool ejectOffLayer = true)
        {
            Editor ed = Curs.Editor;

            PromptSelectionResult psr = ed.GetSelection();
            if (psr.Status != PromptStatus.OK)
            {
                return new ObjectIdCollection();
            }
            return ejectOffLayer ? psr.IDS().RejectOnOffLayer() : psr.IDS();
        }
    }
}
