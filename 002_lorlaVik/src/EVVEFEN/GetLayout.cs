/*
 * Collects sheets to plot from a drawing database and lets the user narrow them down. GetLayouts
 * builds BlockToPlot entries inside one read-only transaction, either from the layouts or from the
 * named views attached to layouts, and orders them by tab position. GetFrame returns an entity's
 * world extents. For named non-dynamic blocks it keeps the block-space box in the caller's
 * dictionary, so later references to the same block only transform the stored box. RemoveRegion
 * and ConfirmRegion let the user drop or keep entries whose extents centre falls inside a picked
 * window, redrawing the markup after each filter.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using System.Collections.Generic;
using System.Linq;

using EDs = lorlaVik.AutoCad.EDs;

namespace EVVEFEN {
		internal static class cmdPlotInTheSame {
			/// <summary>
			/// Only the Layout and View modes fill the list; any other FindWhat value returns it
			/// empty.
			/// </summary>
			public static List<BlockToPlot> GetLayouts(this FindWhat fw, Database db, bool addmodel = false) {
				var pts = new List<BlockToPlot>();
				using (Transaction tr = db.TransactionManager.StartTransaction()) {
					if (fw == FindWhat.Layout) {
						var layoutDictId = (DBDictionary)tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead, false);
						foreach (DBDictionaryEntry e in layoutDictId)
						{
							var layout = (Layout)tr.GetObject(e.Value, OpenMode.ForRead);
							pts.Add(new BlockToPlot
							{
								Layout = e.Value,
								LayoutName = e.Key,
								TabOrder = layout.TabOrder,
								FindWhat = fw
							});
						}
						// Unless addmodel is set, entries whose LayoutName passes Any("model") are
						// dropped, and the rest are sorted by tab position instead of dictionary
						// order.
						pts = (addmodel ? pts : pts.Where(x => !x.LayoutName.Any("model"))).OrderBy(x => x.TabOrder).ToList();
                    }
					else if (fw == FindWhat.View)
					{
						var viewDictId = (ViewTable)tr.GetObject(db.ViewTableId, OpenMode.ForRead);
						int i = 0;
						EDs.Princ("inside=" + i++);
						foreach (ObjectId viewId in viewDictId)
						{
							EDs.Princ("inside=" + i++);
							var view = (ViewTableRecord)tr.GetObject(viewId, OpenMode.ForRead);
							// Views with no layout id are skipped, so only views tied to a layout
							// become entries.
							if (view.Layout != ObjectId.Null)
							{
								var ly = (Layout)tr.GetObject(view.Layout, OpenMode.ForRead, false);
								pts.Add(new BlockToPlot
								{
									View = viewId,
									ViewName = view.Name,
									Layout = view.Layout,
									LayoutName = ly.LayoutName,
									FindWhat = fw,
									TabOrder = ly.TabOrder
								});
							}
						}
						// Within one tab, a view named as an integer sorts by that number.
						// Otherwise the integer from GetIncrement is used if it is above zero, and
						// failing both the view sorts by its index in the unsorted list. For
						// example, "12" sorts as 12, and a name with no usable increment at
						// position 4 sorts as 4.
						pts = pts.OrderBy(x => x.TabOrder)
							.ThenBy(p => Maths.IsInteger(p.ViewName) ? Maths.ToInt(p.ViewName, 0) : Maths.ToInt(p.ViewName.GetIncrement(), -1) > 0 ? Maths.ToInt(p.ViewName.GetIncrement(), -1) : pts.IndexOf(p)).ToList();
					}
					tr.Commit();
				}
				return pts;
			}
			public static Extents3d GetFrame(this Dictionary<string, Extents3d> frame_ext, Entity d, List<string> freezelayers)
			{
				Extents3d ext0 = new Extents3d();
				
				// Reading Bounds can throw for some entities; the exception is swallowed and ext0
				// stays at its default extents.
				try {
					if (d.Bounds.HasValue) ext0 = d.Bounds.Value;
				}
				catch { }
				BlockReference br = d as BlockReference;
				if (br != null)
				{
					// Dynamic blocks skip the cache and are measured on every call.
					if (br.IsDynamicBlock) return br.RealBounds(ref freezelayers);
					var bname = br.RealName();
					if (!frame_ext.ContainsKey(bname))
					{
						// The first reference of a block name is measured and mapped back into
						// block space with the inverse transform, so the stored box does not
						// depend on this reference's position, rotation or scale.
						ext0 = br.RealBounds(ref freezelayers);
						ext0.TransformBy(br.BlockTransform.Inverse());
						frame_ext.Add(br.IsDynamicBlock ? Maths.RandomString(10) : bname, ext0);
					}
					if (frame_ext.ContainsKey(bname))
					{
						ext0 = frame_ext[bname];
						// The stored box is mapped into this reference's placement. For example, a
						// stored box from (0,0) to (420,297) on an unscaled, unrotated insert at
						// (1000,0) becomes (1000,0) to (1420,297).
						ext0.TransformBy(br.BlockTransform);
					}
				}
				return ext0;
			}
		}

internal static class ConfirmRegions
{

	/// <summary>
	/// In Fence sort mode the input comes back unchanged. Otherwise an empty result means the user
	/// cancelled, answered "no" or failed the second corner.
	/// </summary>
	public static List<BlockToPlot> RemoveRegion(this List<BlockToPlot> bls)
	{
		var sortmode = Regs.Get(Defs.kpathIn, "SortMode", Defs.SortPlotOrderName.FirstOrDefault().Value);
		if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.Fence]) return bls;
		var outbls = new List<BlockToPlot>(bls);
		// khu vực loại bỏ
		var ed = EDs.ED();
		// With the RemoveRegion setting off, the prompt only asks whether to continue, and picking
		// a point returns the list unchanged.
		bool rr = Regs.Get(Defs.kpathIn, "RemoveRegion", false);
		var p1 = new PromptPointOptions(rr ? (Defs.vie ? "\nChọn khu vực loại bỏ" : "\nSpecify region to remove") : (Defs.vie ? "\nBạn có muốn tiếp tục không " : "\nDo you want to "))
		{
			AllowNone = true
		};
		p1.Keywords.Add("Continue");
		p1.Keywords.Default = "Continue";
		PromptPointResult ppr = ed.GetPoint(p1);

        // Any status other than a point, a keyword or Enter aborts with an empty list.
        if (ppr.Status != PromptStatus.OK && ppr.Status != PromptStatus.Keyword && ppr.Status != PromptStatus.None) 
		{
			return new List<BlockToPlot>();
		}

        // The condition holds exactly for None, Keyword and OK. Every other status has already
        // returned, so the loop runs until one of its returns fires.
        while (!(ppr.Status != PromptStatus.None && ppr.Status != PromptStatus.Keyword) ||
            ppr.Status == PromptStatus.OK)
        {
            if (ppr.Status == PromptStatus.None) return outbls;
            if (ppr.Status == PromptStatus.Keyword)
            {
                if (ppr.StringResult.Any("continue", "ok")) return outbls;
                if (ppr.StringResult.Any("no")) return new List<BlockToPlot>();
            }
            if (ppr.Status == PromptStatus.OK)
            {
                if (!rr) return outbls;
                var p = Point3dExtensions.ToWCS(ppr.Value);
                var p2 = new PromptCornerOptions((Defs.vie ? "\nChọn điểm thứ hai" : "\nSpecify second point"), ppr.Value);
                PromptPointResult ppr2 = ed.GetCorner(p2);
                if (ppr2.Status == PromptStatus.OK)
                {
                    var p3 = Point3dExtensions.ToWCS(ppr2.Value);
                    Extents3d ext1 = new Extents3d(p, p);
                    ext1.AddPoint(p3);
                    // Blocks centred inside the window are removed, and the loop prompts again so
                    // that several windows can be removed in turn.
                    outbls = outbls.Where(x => !x.Extents3d.MiddleCenter().Inside(ext1)).ToList();
                    MarkupItem.ClearMarkup();
                    outbls.MarkupView(true);
                } else
                {
                    return new List<BlockToPlot>();
                }
            }
            ppr = ed.GetPoint(p1);
            if (ppr.Status != PromptStatus.OK && ppr.Status != PromptStatus.Keyword && ppr.Status != PromptStatus.None)
            {
                return new List<BlockToPlot>();
            }
        }
        return outbls;
	}
	/// <summary>
	/// Follows the same prompt flow as RemoveRegion, but the first complete window keeps only the
	/// blocks centred inside it and ends the loop. Enter or Continue keeps everything.
	/// </summary>
	public static List<BlockToPlot> ConfirmRegion(this List<BlockToPlot> bls)
	{
		var sortmode = Regs.Get(Defs.kpathIn, "SortMode", Defs.SortPlotOrderName.FirstOrDefault().Value);
		if (sortmode == Defs.SortPlotOrderName[SortPlotOrderType.Fence]) return bls;
		var outbls = new List<BlockToPlot>(bls);
		var ed = EDs.ED();
		var p1 = new PromptPointOptions(Defs.vie ? "\nChọn khu vực cần In" : "\nSpecify plot region")
		{
			AllowNone = true
		};
		p1.Keywords.Add("Continue");
		p1.Keywords.Default = "Continue";
		PromptPointResult ppr = ed.GetPoint(p1);

        if (ppr.Status != PromptStatus.OK && ppr.Status != PromptStatus.Keyword && ppr.Status != PromptStatus.None)
        {
            return new List<BlockToPlot>();
        }

        while (!(ppr.Status != PromptStatus.None && ppr.Status != PromptStatus.Keyword) ||
            ppr.Status == PromptStatus.OK)
        {
            if (ppr.Status == PromptStatus.None) return outbls;
            if (ppr.Status == PromptStatus.Keyword)
            {
                if (ppr.StringResult.Any("continue", "ok")) return outbls;
                if (ppr.StringResult.Any("no")) return new List<BlockToPlot>();
            }
            if (ppr.Status == PromptStatus.OK)
            {
                var p = Point3dExtensions.ToWCS(ppr.Value);
                var p2 = new PromptCornerOptions((Defs.vie ? "\nChọn điểm thứ hai" : "\nSpecify second point"), ppr.Value);
                PromptPointResult ppr2 = ed.GetCorner(p2);
                // A failed second corner does not abort here; the loop asks for a first point
                // again.
                if (ppr2.Status == PromptStatus.OK)
                {
                    var p3 = Point3dExtensions.ToWCS(ppr2.Value);
                    Extents3d ext1 = new Extents3d(p, p);
                    ext1.AddPoint(p3);
                    outbls = outbls.Where(x => x.Extents3d.MiddleCenter().Inside(ext1)).ToList();
                    MarkupItem.ClearMarkup();
                    outbls.MarkupView(true);
                    break;
                }
            }
            ppr = ed.GetPoint(p1);
            if (ppr.Status != PromptStatus.OK && ppr.Status != PromptStatus.Keyword && ppr.Status != PromptStatus.None) return new List<BlockToPlot>();
        }
        return outbls;
	}
}
}
