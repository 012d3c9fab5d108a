/*
 * Collects plot windows as BlockToPlot entries from one of three sources: whole layouts or views,
 * an on-screen selection set, or every block or polyline in the current tab that matches a chosen
 * block name or layer. CountAllTheBlock is the entry point. It can gather block names by prompt,
 * then calls CountingPlotIntheSame, which dispatches on FindWhat and, for tab searches, calls
 * GetAllBlockOrPolyline. The static SelectedNames, SelectedLayers, FistSelect and ContinueSelect
 * fields carry the user's choice between these calls, so CountAllTheBlock resets them before
 * dispatching. Found windows are deduplicated with Eq and sorted, and tab searches also get TOC
 * data from labels and block attributes.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime;
using static lorlaVik.AutoCad.EDs;
using static lorlaVik.AutoCad.EntityExtensions;
using Database = Autodesk.AutoCAD.DatabaseServices.Database;

namespace AutoToc {
	internal static class CountingThePlotExtents {
		/// <summary>
		/// Treats x as a pattern. An empty FilePath or a null LayoutName matches anything, while
		/// Layout must be equal. Geometry matches when the centre of x lies inside B's extents, so
		/// the test is not symmetric. Example: x spanning (0,0)-(10,10) has centre (5,5), which
		/// lies inside a B spanning (0,0)-(20,20), so x matches B, but that B does not match x.
		/// </summary>
		public static bool Eq(this BlockToPlot x, BlockToPlot B) {
			return (Equals(x.FilePath, "") || (x.FilePath.Eq(B.FilePath))) && (x.LayoutName == null || (x.LayoutName.Eq(B.LayoutName)))
				&& x.Layout == B.Layout && x.Extents3d.MiddleCenter().Inside(B.Extents3d);
		}
		public static string OverwriteSelectedNames = "";
		public static string OverwriteSelectedLayers = "";
		/// <summary>
		/// Pipe-joined block names (and, below, layer names) chosen for the current search;
		/// GetAllBlockOrPolyline reads them and skips its own prompt when names are already
		/// present.
		/// </summary>
		public static string SelectedNames = "";
		public static string SelectedLayers = "";
		public static bool ContinueSelect = false;
		/// <summary>
		/// One-shot flag: when set, the next GetAllBlockOrPolyline prompt offers the "Last" keyword
		/// as its default, and that call clears it.
		/// </summary>
		public static bool FistSelect = false;
		public static List<string> LayoutArranged = [];
		/// <summary>
		/// Runs under a document lock so the later markup and transactions can write to the
		/// drawing. Returns an empty list as soon as any stage finds nothing or the region
		/// confirmation removes every window.
		/// </summary>
		public static List<BlockToPlot> CountAllTheBlock(this FindWhat fw, SelectObject sel = SelectObject.All) {

			List<BlockToPlot> BlockAll = [];
			using (DOC().LockDocument()) {
				SelectedNames = "";
				SelectedLayers = "";
				// With the registry option on, keeps asking for block names until an empty answer,
				// storing each name once in SelectedNames so the tab search filters by these names
				// without a pick prompt.
				var MultipleSelect = Regs.Get(Defs.kpath, "MultipleSelect", true, RegTFType.YesNo);
				if (MultipleSelect) {
					string inBlk = Gets.GetBlock(Defs.Vie());
					while (!string.IsNullOrEmpty(inBlk)) {
						EDs.WriteLine("\nSelected block name: " + inBlk);
						var lst = SelectedNames.Split("|").ToList();
						if (!lst.Any(x => x.Equals(inBlk))) {
							lst.Add(inBlk);
							SelectedNames = string.Join("|", lst);
						}
						inBlk = Gets.GetBlock(Defs.Vie());
					}
				}
				// Resets the selection flags and arms FistSelect, so the first entity prompt of
				// this run offers to reuse the last stored names.
				ContinueSelect = MultipleSelect = false;
				FistSelect = true;
				BlockAll = CountingPlotIntheSame(fw, sel);
				if (BlockAll.Count == 0)
					return BlockAll;
				// Stores the names and layers actually used, which the "Last" keyword later reads
				// back.
				MyCommands._AutoTOC.LastBlock.Value = SelectedNames;
				MyCommands._AutoTOC.LastLayer.Value = SelectedLayers;
				MarkupViews.MarkupView(BlockAll, true);
				if (MultipleSelect && !fw.Equals(FindWhat.None)) {
					while (ContinueSelect) {
						SelectedNames = "";
						SelectedLayers = "";

						var Blocks = CountingPlotIntheSame(fw, sel);
						if (Blocks.Count <= 0)
							break;
						else {
							BlockAll.Add(Blocks.Where(x => !BlockAll.Any(B => x.Eq(B))));
							BlockAll = SortPlotOrders.SortPlotOrder(BlockAll, "", false);
							MarkupViews.MarkupView(BlockAll, true);
							if (!SelectedNames.Equals("") && !MyCommands._AutoTOC.LastBlock.Value.Contains(SelectedNames)) MyCommands._AutoTOC.LastBlock.Value = MyCommands._AutoTOC.LastBlock.Value == "" ? SelectedNames : MyCommands._AutoTOC.LastBlock.Value + "|" + SelectedNames;
							if (!SelectedLayers.Equals("") && !MyCommands._AutoTOC.LastLayer.Value.Contains(SelectedLayers)) MyCommands._AutoTOC.LastLayer.Value = MyCommands._AutoTOC.LastLayer.Value == "" ? SelectedLayers : MyCommands._AutoTOC.LastLayer.Value + "|" + SelectedLayers;
						}
					}
				}
				if (BlockAll.Count == 0)
					return BlockAll;
				// Only full-tab searches and manual selections reach region confirmation, and
				// manual selection (None) is excluded again below. The confirmation runs only when
				// the PlotRegion option is set and more than one window was found.
				if (BlockAll.Count > 0 && (fw == FindWhat.None || fw == FindWhat.FindAll || fw == FindWhat.BlockInLayout)) {
					var FistLook = Regs.Get(Defs.kpath, "PageReview", false, RegTFType.YesNo);
					bool ConfirmRegionAll = Regs.Get(Defs.kpath, "PlotRegion", false, RegTFType.YesNo);
					if (BlockAll.Count > 1 && ConfirmRegionAll && !fw.Equals(FindWhat.None)) {
						BlockAll = ConfirmRegions.ConfirmRegion(BlockAll, true, false);
						if (BlockAll.Count == 0)
							return BlockAll;
						FistLook = true;
					}
				}
				// Reloads the command's definitions after the search, on every path that reaches
				// this point with at least one window.
				MyCommands._AutoTOC.LoadDefines();
			}
			return BlockAll;
		}
		public static List<string> GetLayoutArranged() {
			List<BlockToPlot> _;
			return (_ = []).Any() ? _.OrderBy(x => x.TabOrder).Select(x => x.LayoutName).ToList() : GetLayoutExtensions.GetLayouts(FindWhat.Layout, HostApplicationServices.WorkingDatabase, true).Select(x => x.LayoutName).ToList();
		}
		/// <summary>
		/// Files returns an empty list, and any FindWhat value not handled below also ends with an
		/// empty list.
		/// </summary>
		public static List<BlockToPlot> CountingPlotIntheSame(this FindWhat findWhat, SelectObject sel = SelectObject.All) {
			Document acDoc = DOC();
			Editor acDocEd = acDoc.Editor;
			Database acCurDb = acDoc.Database;
			var BlockAll = new List<BlockToPlot>();
			EDs.Princ("CountingPlotIntheSame: PlotWhat=" + findWhat.ToString());
			if (findWhat == FindWhat.Files) {
				return new List<BlockToPlot>();
			} else if ((findWhat == FindWhat.View || findWhat == FindWhat.Layout)) {
				// An empty or null selection string keeps every layout or view. Otherwise a layout
				// or view is kept when its handle text occurs in that string. The result is
				// ordered by tab, then by view name.
				string PlotLayout = GetLayoutExtensions.GetSelectionList(findWhat);
				BlockAll = PlotLayout == null || PlotLayout == "" ? GetLayoutExtensions.GetLayouts(findWhat, HostApplicationServices.WorkingDatabase, false) :
					GetLayoutExtensions.GetLayouts(findWhat, HostApplicationServices.WorkingDatabase, false).Where(x => findWhat == FindWhat.Layout ? PlotLayout.Contains(x.Layout.Handle.ToString()) : PlotLayout.Contains(x.View.Handle.ToString())).ToList();
				return BlockAll.OrderBy(x => x.TabOrder).ThenBy(x => x.ViewName).ToList();
			} else if (findWhat == FindWhat.None) {
				// Selection filter on DXF code 0 (object type): both block inserts and any
				// polyline type by default, narrowed to one kind by sel.
				var Objs = new List<object> { 0, "INSERT,*POLYLINE" };
				if (sel == SelectObject.Block)
					Objs = new List<object> { 0, "INSERT" };
				if (sel == SelectObject.Polyline)
					Objs = new List<object> { 0, "*POLYLINE" };
				var objIds = acDocEd.Select(Objs.ToArray());
				if (objIds.Count > 0) {
					using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction()) {
						BlockTableRecord curSpace = acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForRead) as BlockTableRecord;
						var cachedFrames = new Dictionary<string, Extents3d>();
						foreach (ObjectId id in objIds) {
							var ent = acTrans.GetObject(id, OpenMode.ForRead) as Entity;
							// Skips invisible entities, entities without bounds and degenerate
							// ones thinner than 0.001 in either direction, since they cannot frame
							// a plot area.
							if (ent is null || !ent.Visible || !ent.Bounds.HasValue || ent.Width() < 0.001 || ent.Height() < 0.001)
								continue;
							// The frame cache is shared across the loop so repeated lookups reuse
							// earlier results.
							var extents = GetFrames.GetFrame(cachedFrames, ent);
							var btp = new BlockToPlot() { Extents3d = extents, Layout = curSpace.LayoutId, FilePath = acDoc.Name };
							// A window whose centre falls inside an already kept window (same file
							// and layout) is dropped.
							if (!BlockAll.Any(x => x.Eq(btp))) BlockAll.Add(btp);
						}
						acTrans.Commit();
					}
					// Sorting of manual selections defaults to on; otherwise pick order is kept.
					if (Regs.Get(Defs.kpath, "SortManualSelect", true, RegTFType.YesNo))
						BlockAll = SortPlotOrders.SortPlotOrder(BlockAll, "", false);
					EDs.WriteLine($"Found total: {BlockAll.Count} plot windows");
				}
			} else {
				if (findWhat == FindWhat.BlockInLayout) {
					// Both tab modes search only the tab named by CTAB; BlockInLayout returns
					// directly, FindAll falls through to the shared return.
					return sel.GetAllBlockOrPolyline([Sysvar.String("CTAB")]);
				} else if (findWhat == FindWhat.FindAll) {
					BlockAll = sel.GetAllBlockOrPolyline([Sysvar.String("CTAB")]);
				}
			}
			return BlockAll;
		}

		public static List<BlockToPlot> GetAllBlockOrPolyline(this SelectObject sel, params string[] ctabs) {
			var list = new List<BlockToPlot>();
			Document acDoc = DOC();
			Editor acDocEd = ED();
			Database acCurDb = HostApplicationServices.WorkingDatabase;
			// The prompt accepts block references and the three polyline classes, with exact class
			// matching; other entities get the reject message.
			var Overrule = new PromptEntityOptions("\nSelect " + (sel == SelectObject.All ? $"Block and Polyline" : $"{sel}") + " for plotting ");
			Overrule.SetRejectMessage("\nUsing '" + (sel == SelectObject.All ? $"Block and Polyline" : $"{sel}") + "' only!");

			Overrule.AddAllowedClass(typeof(BlockReference), true);
			Overrule.AddAllowedClass(typeof(Polyline), true);
			Overrule.AddAllowedClass(typeof(Polyline2d), true);
			Overrule.AddAllowedClass(typeof(Polyline3d), true);
			if (FistSelect) {
				Overrule.Keywords.Add("Last");
				Overrule.Keywords.Default = "Last";
				Overrule.AllowNone = true;
			}
			// Cleared right after use so later prompts in the same run do not default to "Last".
			FistSelect = false;
			List<string> selectedNames = string.IsNullOrEmpty(SelectedNames) ? [] : SelectedNames.Split("|").ToList();
			var selectedLayers = new List<string>();
			if (selectedNames == null || selectedNames.Count == 0) {
				var Sel = acDocEd.GetEntity(Overrule);
				// Cancel or an error ends the search with no windows.
				if (Sel.Status != PromptStatus.OK && Sel.Status != PromptStatus.Keyword)
					return [];
				var objectId = Sel.Status != PromptStatus.OK ? ObjectId.Null : Sel.ObjectId;
				if (objectId.Equals(ObjectId.Null)) {
					// Stored names are reused when the keyword is taken or while ContinueSelect is
					// set; either way the loop stops asking afterwards.
					if (ContinueSelect || Sel.Status == PromptStatus.Keyword) {
						// Taking the keyword, or a null pick while ContinueSelect is set, restores
						// the names and layers saved by the previous run, dropping empty entries.
						selectedNames = MyCommands._AutoTOC.LastBlock.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
						selectedLayers = MyCommands._AutoTOC.LastLayer.Value.Split("|", StringSplitOptions.RemoveEmptyEntries).ToList();
					}
					ContinueSelect = false;
				} else if (objectId.ObjectClass.Name.Any("block")) {
					selectedNames.Add(objectId.RealName());
				} else {
					selectedLayers.Add((objectId.Clone() as Entity).Layer);
				}
			}
			if (selectedNames.Any() || selectedLayers.Any()) {
				SelectedNames = selectedNames.Any() ? string.Join("|", selectedNames) : "";
				SelectedLayers = selectedLayers.Any() ? string.Join("|", selectedLayers) : "";
				// The registry settings are keyed by block names when any exist, otherwise by
				// layers.
				MyCommands.CurrentWDS = WDSave.GetFromRegistry(selectedNames.Any() ? SelectedNames : SelectedLayers);
				using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction()) {
					Dictionary<string, Extents3d> cachedFrames = [];
					var w = 0;
					foreach (var z in ctabs) {
						// Code 410 limits the search to the tab. With layers chosen, the filter
						// admits any insert in that tab, or a polyline whose layer (code 8) is in
						// the comma-separated layer list.
						var keyValuePairs = new List<object> { 0, "INSERT", 410, z };
						if (selectedLayers.Any()) {
							keyValuePairs = [410, z, -4, "<OR", 0, "INSERT", -4, "<AND", 0, "*POLYLINE", 8, selectedLayers.Join(","), -4, "AND>", -4, "OR>"];
						}
						var objs = acDocEd.SelectAll(keyValuePairs.ToArray());
						// Text-bearing entities of the tab are collected once per tab and handed
						// to CalculateTOC as label candidates.
						var lblk = cmdAssignRegions.GetContentsInTab(acDocEd, z);
						List<(Entity ent, ObjectId id)> lbls = [.. lblk.ToDBS<Entity>(acTrans, OpenMode.ForRead, x => Ents.GetText(x) != "").Select(x => (ent: x, id: x.ObjectId))];
						List<BlockToPlot> LBlk = [];
						foreach (ObjectId id in objs) {
							if (id.IsErased) continue;
							var ent = acTrans.GetObject(id, OpenMode.ForRead) as Entity;
							if (ent is null || !ent.Visible) continue;
							if (ent is BlockReference br) {
								if (selectedNames.Any(x => x.Eq(br.RealName()))) {
									Extents3d extents3D = GetFrames.GetFrame(cachedFrames, br);
									// TabOrder records the position of the tab in ctabs, e.g. 0
									// for the first and 1 for the second; Layout is left unset on
									// this path.
									var btp = new BlockToPlot() { Extents3d = extents3D, LayoutName = z, FilePath = acDoc.Name, TabOrder = w, BlockReference = br };
									btp.Atts = BurstAtts(br);
									// Checked against both earlier tabs and this tab, so a window
									// is not counted twice.
									if (!list.Any(x => x.Eq(btp)) && !LBlk.Any(x => x.Eq(btp))) LBlk.Add(btp);
								}
							} else if (ent is Curve cv && selectedLayers.Any(x => x.Eq(cv.Layer))) {
								// Inserts whose names were not chosen fall through both branches
								// because a BlockReference is not a Curve.
								var btp = new BlockToPlot() { Extents3d = (Extents3d)cv.Bounds, LayoutName = z, FilePath = acDoc.Name, TabOrder = w, Curve = cv };
								if (!list.Any(x => x.Eq(btp)) && !LBlk.Any(x => x.Eq(btp))) LBlk.Add(btp);
							}
						}
						// Each tab is sorted and given TOC data on its own before being appended,
						// so the order of tabs in ctabs is preserved.
						LBlk = SortPlotOrders.SortPlotOrder(LBlk, z, false);
						CalculateTOCs.CalculateTOC(LBlk, lbls, MyCommands.CurrentWDS);
						list.Add(LBlk);
						w++;
					}
					acTrans.Commit();
				}
				EDs.WriteLine($"Found total: {list.Count} plot windows");
			}
			return list;
		}

		/// <summary>
		/// Returns detached text entities paired with the source object id, for use as TOC text.
		/// Constant attribute definitions are read from the block definition because AutoCAD
		/// creates no attribute references for them.
		/// </summary>
		private static List<(Entity ent, ObjectId id)> BurstAtts(this BlockReference br) {
			var list = new List<(Entity, ObjectId)>();
			Database acCurDb = HostApplicationServices.WorkingDatabase;
			using (Transaction acTrans = acCurDb.TransactionManager.StartTransaction()) {
				var btr = acTrans.GetObject(br.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
				foreach (ObjectId id in btr) {
					if (id.ObjectClass.Name == "AcDbAttributeDefinition") {
						var attDef = acTrans.GetObject(id, OpenMode.ForRead) as AttributeDefinition;
						// Only constant, visible, non-blank definitions are copied; copies take
						// the definition's layer and style properties, and AdjustAlignment places
						// the aligned text against the database.
						if (attDef.Constant && !attDef.Invisible && attDef.TextString.Trim().Length > 0) {
							var result = new DBText();
							result.Position = attDef.BasePoint();
							result.SetPropertiesFrom(attDef);
							result.TextString = attDef.TextString;
							result.AdjustAlignment(acCurDb);
							list.Add((result, id));
						}
					}
				}
				// Collection items are taken as either ObjectId or AttributeReference, and both
				// forms are handled.
				foreach (object o in br.AttributeCollection) {
					AttributeReference attRef = null;
					if (o is ObjectId id2) {
						attRef = acTrans.GetObject(id2, OpenMode.ForRead) as AttributeReference;
					} else if (o is AttributeReference reference) attRef = o as AttributeReference;

					if (attRef is not null && !attRef.Invisible && attRef.TextString.Trim().Length > 0) {
						// Multiline attributes are copied as MText clones; single-line ones become
						// a DBText built like the constant definitions above.
						if (attRef.IsMTextAttribute) {
							var clone = attRef.MTextAttribute.Clone() as MText;
							list.Add((clone, attRef.ObjectId));
						} else {
							var cloneText = new DBText();
							cloneText.Position = attRef.BasePoint();
							cloneText.SetPropertiesFrom(attRef);
							cloneText.TextString = attRef.TextString;
							cloneText.AdjustAlignment(acCurDb);
							list.Add((cloneText, attRef.ObjectId));
						}
					}
				}
				acTrans.Commit();
			}
			return list;
		}
	}

}
