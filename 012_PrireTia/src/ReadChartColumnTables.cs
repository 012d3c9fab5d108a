/*
 * Reads a column schedule drawn as AutoCAD text and turns each filled cell into an ItemSegment.
 * Column names come from idtxts, row levels from lvtxts and cell dimensions from dmsxts. Each
 * column/row pair forms a cell rectangle, and the dimension text inside it becomes one segment. A
 * cell that is empty or holds 同上 takes the nearest proper text above it in the same column. After
 * the user confirms, the segments are appended to MyCommands.MS.Masters. Unmatched cells and
 * copied fill-ins are highlighted.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.Debug;

namespace PrireTia
{
	internal static class ReadChartColumnTables
	{
		public static void Read(ItemType DVT, List<ObjectId> idtxts, List<ObjectId> lvtxts, List<ObjectId> dmsxts, string familyname, List<string> ParamsExchange)
		{
			// Name texts are sorted left to right, and top to bottom within equal X. Half the
			// centre distance between the first two gives the cell half-width; with a single name
			// it falls back to ten text heights.
			List<DBText> list = lorlaVik.AutoCad.DBObjectCollectionExtensions.Explode<Entity>(lorlaVik.AutoCad.DBObjectCollectionExtensions.Clone<Entity>(idtxts, null)).Where((DBText x) => x.TextString != "" && x.Height > 0.001).OrderBy((DBText x) => lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).X).ThenBy((DBText x) => -lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y).ToList<DBText>();
			// Example: name centres at X=0 and X=1000 give dx=500.
			double num = (list.Count > 1) ? (0.5 * lorlaVik.AutoCad.Point3dExtensions.Dist2d(lorlaVik.AutoCad.CurveExtensions.MiddleCenter(list[0]), lorlaVik.AutoCad.CurveExtensions.MiddleCenter(list[1]))) : (10.0 * list[0].Height);
			List<DBText> list2 = lorlaVik.AutoCad.DBObjectCollectionExtensions.Explode<Entity>(lorlaVik.AutoCad.DBObjectCollectionExtensions.Clone<Entity>(lvtxts, null)).Where((DBText x) => x.TextString != "" && x.Height > 0.001).OrderBy((DBText x) => lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).X).ToList<DBText>();
			// This half-height is only used for rows that lack a bounding curve on both sides.
			double num2 = (list2.Count > 1) ? (0.5 * Math.Abs(lorlaVik.AutoCad.CurveExtensions.MiddleCenter(list2[1]).Y - lorlaVik.AutoCad.CurveExtensions.MiddleCenter(list2[0]).Y)) : (10.0 * list2[0].Height);
			// Curves from the level selection act as row separators and are sorted bottom to top
			// for the below/above lookups.
			List<Curve> list3 = lorlaVik.AutoCad.DBObjectCollectionExtensions.Clone<Curve>(lvtxts, null).OrderBy((Curve x) => lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y).ToList<Curve>();
			List<DBText> list4 = lorlaVik.AutoCad.DBObjectCollectionExtensions.Explode<Entity>(lorlaVik.AutoCad.DBObjectCollectionExtensions.Clone<Entity>(dmsxts, null)).Where((DBText x) => x.TextString != "" && x.Height > 0.001).OrderBy((DBText x) => lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).X).ThenBy((DBText x) => -lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y).ToList<DBText>();
			List<ItemSegment> list5 = new List<ItemSegment>();
			List<Curve> list6 = new List<Curve>();
			List<Entity> list7 = new List<Entity>();
			foreach (DBText levelText in list2)
			{
				// Nearest separator below the level text; the next line finds the nearest one
				// above it.
				Curve curve = list3.LastOrDefault((Curve x) => lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y < lorlaVik.AutoCad.CurveExtensions.MiddleCenter(levelText).Y);
				Curve curve2 = list3.FirstOrDefault((Curve x) => lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y > lorlaVik.AutoCad.CurveExtensions.MiddleCenter(levelText).Y);
				double Y = lorlaVik.AutoCad.CurveExtensions.MiddleCenter(levelText).Y;
				double dy = num2;
				if (curve2 != null && curve != null)
				{
					// With both separators present, the row band spans them exactly. Example:
					// curves at Y=100 and Y=400 give dy=150 and Y=250.
					dy = 0.5 * (lorlaVik.AutoCad.CurveExtensions.MiddleCenter(curve2).Y - lorlaVik.AutoCad.CurveExtensions.MiddleCenter(curve).Y);
					Y = 0.5 * (lorlaVik.AutoCad.CurveExtensions.MiddleCenter(curve2).Y + lorlaVik.AutoCad.CurveExtensions.MiddleCenter(curve).Y);
				}
				foreach (DBText nameText in list)
				{
					double X = lorlaVik.AutoCad.CurveExtensions.MiddleCenter(nameText).X;
					double dx = num;
					Extents3d extents3d = default(Extents3d);
					extents3d.AddPoint(new Point3d(X - dx, Y - dy, 0.0));
					extents3d.AddPoint(new Point3d(X + dx, Y + dy, 0.0));
					// The rectangle is shrunk by 20% of the smaller half-size so neighbouring cell
					// marks stay apart. Red (1) marks a cell with no usable text.
					Polyline polyline = Curves.FromExtents(lorlaVik.AutoCad.ExtentsExtensions.GetOffset(extents3d, -0.2 * lorlaVik.Maths.Min(new double[]
					{
						dx,
						dy
					})));
					polyline.ColorIndex = 1;
					// A text belongs to the cell when its centre lies within dx horizontally and
					// dy vertically of the cell centre.
					DBText dbtext = list4.FirstOrDefault((DBText x) => lorlaVik.DoubleExtensions.Eq(lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).X, X, dx) && lorlaVik.DoubleExtensions.Eq(lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y, Y, dy));
					if (dbtext == null || dbtext.TextString.Trim() == "同上")
					{
						// Fill-down: take the closest non-同上 text above in the same column. A copy
						// of it is moved to this row's Y and drawn with the cell in green (3) to
						// show it was inherited.
						dbtext = list4.Where((DBText x) => lorlaVik.DoubleExtensions.Eq(lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).X, X, dx) && lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y > Y && x.TextString.Trim() != "同上").OrderBy((DBText x) => lorlaVik.DoubleExtensions.Abs(lorlaVik.AutoCad.CurveExtensions.MiddleCenter(x).Y - Y)).FirstOrDefault<DBText>();
						if (dbtext != null)
						{
							DBText dbtext2 = dbtext.Clone() as DBText;
							lorlaVik.AutoCad.TransformExtensions.Move(dbtext2, 0.0, Y - lorlaVik.AutoCad.CurveExtensions.MiddleCenter(dbtext2).Y, 0.0);
							list7.Add(dbtext2);
							polyline.ColorIndex = 3;
							dbtext2.ColorIndex = 3;
							list6.Add(polyline);
						}
					}
					if (dbtext != null)
					{
						// Hyphens are removed from Dimension, and the parameter names joined with
						// "|" are stored in Note.
						ItemSegment itemSegment = new ItemSegment
						{
							ItemType = DVT,
							Name = nameText.TextString.Trim(),
							BaseLevels = lorlaVik.ListExtensions.ConvertToList<string>(levelText.TextString.Trim()),
							BaseLevel = levelText.TextString.Trim(),
							FamilyName = familyname,
							Dimension = dbtext.TextString.Replace("-", "").Trim(),
							Note = lorlaVik.StringExtensions.Join(ParamsExchange, "|")
						};
						// Each split piece keeps only digits and dots, so unit letters or
						// separators inside a piece are dropped.
						List<string> vals = (from x in lorlaVik.StringExtensions.SplitDefault(dbtext.TextString.Replace("-", ""), StringSplitOptions.RemoveEmptyEntries, new string[0])
						select System.Text.RegularExpressions.Regex.Replace(x.Trim(), "[^0-9.]", "")).ToList<string>();
						lorlaVik.AutoCad.EDs.Princ(" vals=" + lorlaVik.StringExtensions.Join(vals, ", "), "");
						List<string> params1 = ParamsExchange;
						// Values are assigned to the ParamsExchange property names by position.
						// Whichever list is longer has its extra entries ignored.
						for (int num3 = 0; num3 < lorlaVik.Maths.Min(params1.Count, vals.Count); num3++)
						{
							itemSegment.SetProperty(params1[num3], vals[num3]);
						}
						lorlaVik.AutoCad.EDs.Princ("Add new Master: " + itemSegment.ToString(), "");
						list5.Add(itemSegment);
					}
					else
					{
						// Cells with no match keep the red rectangle for highlighting.
						list6.Add(polyline);
					}
				}
			}
			// Only a Yes answer commits the segments; No or Cancel discards them, but the
			// highlights below are still drawn.
			if (list5.Count > 0 && lorlaVik.AutoCad.EDs.Message("Bạn có muốn thêm thông tin Master vào dữ liệu bản vẽ hay không? ", "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation) == DialogResult.Yes)
			{
				lorlaVik.ListExtensions.Add<ItemSegment>(MyCommands.MS.Masters, list5);
				// Save and counting are refreshed after the append so they reflect the new masters
				// before the palette is shown.
				MyCommands.MS.UpdateMasterSave();
				MyCommands.MS.UpdateCounting();
				MyCommands.ShowPaletteMasterView(DVT);
			}
			// Marks use ClearWhen.Specify, so they remain until cleared elsewhere.
			MarkupExtensions.Markup<Curve>(list6, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.Specify);
			MarkupExtensions.Markup<Entity>(list7, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.Specify);
		}
	}
}
