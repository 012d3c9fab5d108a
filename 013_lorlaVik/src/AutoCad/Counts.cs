/*
 * Builds AutoCAD table entities from rows of strings and lets the user drag them into the current
 * space, and turns selected block references into such rows. The prompt methods copy the text to
 * the clipboard, then loop: each pass builds a fresh table through CreateRealTable, drags it with
 * a jig in InsertRealTableGetPoint, and on a keyword changes a stored setting and prompts again.
 * BlockCounting gathers block references, reorders them with SortByAttribute, and produces two
 * parallel row lists, plain values and field codes, and the stored UseField setting picks which
 * one fills the cells.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using static lorlaVik.AutoCad.Blocks;



namespace lorlaVik.AutoCad
{
	public static class Counts
	{
		/// <summary>
		/// Xuất bảng lên bản vẽ có thể kéo ra nơi đặt và xuất giá trị
		/// </summary>
		/// <param name="result">Giá trị</param>
		/// <param name="header">Tiêu đề</param>
		/// <param name="retkw">Keywork</param>
		/// <returns>ObjectId</returns>
		public static ObjectId GetRealTablePointId(string kpath, List<List<string>> result, List<List<string>> fresult, string header, string title, string retkw = "Copy Textheight Field", bool vie = false)
		{
			// Keywords come from the space-separated retkw list, and Copy becomes the default
			// keyword whenever it is offered.
			var ppOpt = new PromptPointOptions("\nSpecify a point");
			Vars.AddKword(ppOpt, retkw);
			if (retkw.Contains("Copy")) ppOpt.Keywords.Default = "Copy";
			ppOpt.AllowNone = true;
			try
			{
				// The clipboard is filled before any prompt, so choosing Copy later only has to
				// report it; a clipboard failure is swallowed so that the table can still be
				// placed.
				Clipboard.SetText(title + (title != "" ? "\n" : "") + header + (header != "" ? "\n" : "") + result.ToStr("\n", "\t"));
			}
			catch { }

			var id = ObjectId.Null;
			string resultKW = "";
			// The table is rebuilt on every pass, so a text height or field choice made through a
			// keyword shows in the next preview.
			var status = InsertRealTableGetPoint(ppOpt, result, fresult, header, title, ref resultKW, kpath, ref id);
			while (status == PromptStatus.Keyword)
			{
				if (resultKW == "Textheight")
				{
					var status1 = Vars.Get(kpath, "Textheight", "", 1);
					// Cancelling the text height prompt ends the whole command with no table.
					if (status1 != PromptStatus.OK) return ObjectId.Null;
				}
				else if (resultKW == "Copy")
				{
					EDs.WriteLine(vie ? "Dữ liệu đã được copy vào Clipboard" : "Data was copied to the Clipboard");
					// Copy ends the command with a null id, because the data is already on the
					// clipboard.
					return ObjectId.Null;
				}
				else if (resultKW == "Field")
				{
					// Toggles the UseField setting, which decides whether CreateRealTable fills
					// cells from fresult or from the plain values.
					Vars.TrueFalseToggle(kpath, "UseField", true, vie ? "Sử dụng Field" : "Use Field", vie ? "Không sử dụng Field" : "Not use Field");
				}
				status = InsertRealTableGetPoint(ppOpt, result, fresult, header, title, ref resultKW, kpath, ref id);
			}
			// Null unless a point was picked and the table was appended to the drawing.
			return id;
		}

		/// <summary>
		/// Same keyword loop as GetRealTablePointId, but it returns a status instead of an id: OK
		/// after Copy or after the table is placed, Cancel when the text height prompt fails,
		/// otherwise the jig's own status.
		/// </summary>
		public static PromptStatus GetRealTablePoint(string kpath, List<List<string>> result, List<List<string>> fresult, string header, string title, string retkw = "Copy Textheight Field", bool vie = false)
		{
			var ppOpt = new PromptPointOptions("\nSpecify a point");
			Vars.AddKword(ppOpt, retkw);
			if (retkw.Contains("Copy")) ppOpt.Keywords.Default = "Copy";
			ppOpt.AllowNone = true;
			try
			{
				Clipboard.SetText(title + (title != "" ? "\n" : "") + header + (header != "" ? "\n" : "") + result.ToStr("\n", "\t"));
			}
			catch { }

			string resultKW = "";
			var status = InsertRealTableGetPoint(ppOpt, result, fresult, header, title, ref resultKW, kpath);
			while (status == PromptStatus.Keyword)
			{
				if (resultKW == "Textheight")
				{
					var status1 = Vars.Get(kpath, "Textheight", "", 1);
					if (status1 != PromptStatus.OK) return PromptStatus.Cancel;
				}
				else if (resultKW == "Copy")
				{
					EDs.WriteLine(vie ? "Dữ liệu đã được copy vào Clipboard" : "Data was copied to the Clipboard");
					return PromptStatus.OK;
				}
				else if (resultKW == "Field")
				{
					Vars.TrueFalseToggle(kpath, "UseField", true, vie ? "Sử dụng Field" : "Use Field", vie ? "Không sử dụng Field" : "Not use Field");
				}
				status = InsertRealTableGetPoint(ppOpt, result, fresult, header, title, ref resultKW, kpath);
			}
			return status;
		}

		/// <summary>
		/// Create real table.
		/// </summary>
		/// <param name="pt"> a location to be display</param>
		/// <param name="header"> a string with each column separated by "\t"</param>
		/// <param name="contents"> contents</param>
		/// <param name="fresult"> Fields</param>
		/// <param name="title"> a string describes the general infomation</param>
		/// <param name="kpath"> Key path in Registries</param>
		/// <returns>a table as a class object TABLE</returns>
		public static Table CreateRealTable(Point3d pt, List<List<string>> contents, List<List<string>> fresult, string header, string title, string kpath)
		{
			Document dwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
			Database db = dwg.Database;
			Editor ed = dwg.Editor;
			double textheight = Regs.Get(kpath, "TextHeight", 1.0);
			bool fField = Regs.Get(kpath, "UseField", true);

			int nRows = contents.Count;
			// The column count comes from the tab-separated header, or from the first data row
			// when there is no header; an empty contents list with no header has no first row to
			// read.
			int nCols = header != "" ? header.Split('\t').Length : contents[0].Count;
			Table tb = new Table();
			tb.Position = pt;
			tb.TableStyle = db.Tablestyle;
			// For example, a title, the header "A\tB\tC" and 4 data rows give a table of 6 rows
			// and 3 columns.
			tb.SetSize(nRows + (header != "" ? 1 : 0) + (title != "" ? 1 : 0), nCols);
			// Data rows are 3 text heights tall, while the title and header rows below are set to
			// 4.
			tb.SetRowHeight(3 * textheight);

			int irow = 0;
			if (title != "")
			{
				tb.Rows[irow].Height = 4 * textheight;
				tb.Cells[irow, 0].TextHeight = textheight * 1.5;
				tb.Cells[irow, 0].TextString = title;
				tb.Cells[irow, 0].Alignment = CellAlignment.MiddleCenter;
				irow++;
			}
			else tb.Rows[0].Style = "Data";
			if (header != "")
			{
				tb.Rows[irow].Height = 4 * textheight;
				string[] hs = header.Split('\t');
				for (int col = 0; (col < hs.Length) && (col < nCols); col++)
				{
					tb.Cells[irow, col].TextHeight = textheight;
					tb.Cells[irow, col].TextString = hs[col];
					tb.Cells[irow, col].Alignment = CellAlignment.MiddleCenter;
				}
				irow++;
			}
			// Holds the longest plain-text length found in each column, used below to size the
			// columns.
			DoubleCollection lenghs = new DoubleCollection();
			for (int i = 0; i < nCols; i++) lenghs.Add(0);

			for (int irec = 0; irec < nRows; irec++)
			{
				string[] s = contents[irec].ToArray();
				// Rows shorter than nCols leave their remaining cells empty, and extra values
				// beyond nCols are ignored.
				for (int col = 0; col < nCols && col < s.Length; col++)
				{
					tb.Cells[irow + irec, col].TextHeight = textheight;
					try
					{
						// When fields are on, the cell shows the field code, but the column width
						// and alignment are still worked out from the plain value s[col].
						tb.Cells[irow + irec, col].TextString = fField && fresult != null ? fresult[irec][col] : s[col];
						if (lenghs[col] < s[col].Length) lenghs[col] = s[col].Length;
						tb.Cells[irow + irec, col].Borders.Horizontal.Margin = textheight;
						tb.Cells[irow + irec, col].Borders.Vertical.Margin = textheight;
						// Integers are centered, other numbers right-aligned, and any other text
						// left-aligned.
						if (s[col].IsInteger()) tb.Cells[irow + irec, col].Alignment = CellAlignment.MiddleCenter;
						else if (s[col].IsDouble()) tb.Cells[irow + irec, col].Alignment = CellAlignment.MiddleRight;
						else tb.Cells[irow + irec,col].Alignment = CellAlignment.MiddleLeft;
					}
					catch (System.Exception e) { EDs.Princ("CreateTable:" + e.Message); }
				}
			}
			// Width is the larger of 10 text heights and the longest value times 1.5, rounded up,
			// in text heights; with text height 2.5 and a longest value of 12 characters this
			// gives ceil(18) × 2.5 = 45 rather than 25.
			for (int col = 0; col < nCols; col++) tb.Columns[col].Width = Math.Max(10 * textheight, Math.Ceiling(lenghs[col] * 1.5) * textheight);
			if (title != "") tb.Cells[0, 0].Alignment = CellAlignment.MiddleCenter;
			tb.GenerateLayout();
			// Puts the table on the layer stored under TextLayer for this key path, with "0" as
			// the default.
			tb.SetLayer(kpath, "TextLayer", "0");
			return tb;
		}

		/// <summary>
		/// Open Jig displays the table and get position to insert to database.
		/// </summary>
		/// <param name="ppo">PromptPointOptions</param>
		/// <param name="contents">Table contents</param>
		/// <param name="header">Header</param>
		/// <param name="kw">Keywork</param>
		/// <param name="KeyPath">Registry key path</param>
		/// <param name="id">ObjectId</param>
		public static PromptStatus InsertRealTableGetPoint(PromptPointOptions ppo, List<List<string>> contents, List<List<string>> fresult, string header, string title, ref string kw, string KeyPath, ref ObjectId id)
		{
			Database db = HostApplicationServices.WorkingDatabase;
			Editor ed = Curs.Editor;
			// The table is built at the origin; the jig moves it, and its final position is set
			// only after a point is accepted.
			Table tb = CreateRealTable(new Point3d(0, 0, 0), contents, fresult, header, title, KeyPath);
			DBObjectCollection ents = new DBObjectCollection();
			ents.Add(tb);
			// Convert PromptPointOptions to JigPromptPointOptions and assign new Jig class
			JigPromptPointOptions jigOpt = ppo.ToJPPO();
			InsertTalbeJig jig = new InsertTalbeJig(jigOpt, ents);
			// Run Jig
			PromptResult result = ed.Drag(jig);
			PromptStatus status = result.Status;
			if (status == PromptStatus.OK)
			{
				using (Transaction acTrans = db.TransactionManager.StartTransaction())
				{
					// The table is added to whichever space is current, model or paper.
					BlockTableRecord btr = acTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
					tb.Position = jig.DragPoint;
					// The id of the new entity is handed back through the ref parameter.
					id = btr.AppendEntity(tb);
					acTrans.AddNewlyCreatedDBObject(tb, true);
					acTrans.Commit();
				}
			}
			else if (status == PromptStatus.Keyword)
			{
				// The keyword is passed back so the caller's loop can act on it and call this
				// method again.
				kw = result.StringResult;
			}
			// A table that was not added to the database has no owner, so it is disposed here;
			// after OK the transaction owns it.
			if (status != PromptStatus.OK) tb.Dispose();
			return status;
		}

		/// <summary>
		/// Open Jig displays the table and get position to insert to database.
		/// </summary>
		/// <param name="ppo">PromptPointOptions</param>
		/// <param name="contents">Table contents</param>
		/// <param name="header">Header</param>
		/// <param name="kw">Keywork</param>
		/// <param name="KeyPath">Registry key path</param>
		/// <returns>PromptStatus</returns>
		public static PromptStatus InsertRealTableGetPoint(PromptPointOptions ppo, List<List<string>> contents, List<List<string>> fresult, string header, string title, ref string kw, string KeyPath)
		{
			Database db = HostApplicationServices.WorkingDatabase;
			Editor ed = Curs.Editor;
			Table tb = CreateRealTable(new Point3d(0, 0, 0), contents, fresult, header, title, KeyPath);
			DBObjectCollection ents = new DBObjectCollection();
			ents.Add(tb);
			// Convert PromptPointOptions to JigPromptPointOptions and assign new Jig class
			JigPromptPointOptions jigOpt = ppo.ToJPPO();
			InsertTalbeJig jig = new InsertTalbeJig(jigOpt, ents);
			// Run Jig
			PromptResult result = ed.Drag(jig);
			PromptStatus status = result.Status;
			if (status == PromptStatus.OK)
			{
				using (Transaction acTrans = db.TransactionManager.StartTransaction())
				{
					BlockTableRecord btr = acTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
					tb.Position = jig.DragPoint;
					btr.AppendEntity(tb);
					acTrans.AddNewlyCreatedDBObject(tb, true);
					acTrans.Commit();
				}
			}
			else if (status == PromptStatus.Keyword)
			{
				kw = result.StringResult;
			}
			if (status != PromptStatus.OK) tb.Dispose();
			return status;
		}

		/// <summary>
		/// Selection is limited to block insertions, and only those whose REALNAME() matches the
		/// upper-cased blkname are counted.
		/// </summary>
		public static void BlockCounting(string kpath, string blkname, string title = "", string header = "", string orders = "X\tY")
		{
			Database db = HostApplicationServices.WorkingDatabase;
			Editor ed = Curs.Editor;
			var sss = ed.GetSelection(new SelectionFilter(new TypedValue[] { new((int)DxfCode.Start, "INSERT") }));
			if (sss.Status != PromptStatus.OK) return;

			ObjectIdCollection IDs = new ObjectIdCollection();
			using (Transaction tr = db.TransactionManager.StartTransaction())
			{
				foreach (SelectedObject so in sss.Value)
				{
					var blk = tr.GetObject(so.ObjectId, OpenMode.ForRead) as BlockReference;
					if (blk is null) continue;
					if (blk.REALNAME() != blkname.ToUpper()) continue;
					IDs.Add(so.ObjectId);
				}
				tr.Commit();
			}
			BlockCounting(IDs, kpath, title, header, orders);
		}

		public static void BlockCounting(this ObjectIdCollection ids, string kpath, string title = "", string header = "", string orders = "STT\tName\tX\tY")
		{
			var res = new List<List<string>>();
			var fRL = new List<List<string>>();
			BlockCounting(ids, kpath, ref res, ref fRL, orders);
			// Nothing is shown when no rows were produced and there is no header to display.
			if (res.Count == 0 && header == "") return;
			Counts.GetRealTablePoint(kpath, res, fRL, header, title);
		}

		/// <summary>
		/// Fills Rows with plain values and fRows with field codes, one row per block reference and
		/// one cell per heading in orders. Heading STT gives a running number, X, Y and Z give the
		/// insertion point, and any other heading reads attributes whose tag matches it, ignoring
		/// case.
		/// </summary>
		public static void BlockCounting(this ObjectIdCollection ids, string kpath, ref List<List<string>> Rows, ref List<List<string>> fRows, string orders = "STT\tName\tX\tY")
		{
			string[] head = orders.Split('\t');
			Rows = [];
			fRows = [];
			string pre = Regs.Get<string>(kpath, "Precision", "0.000");
			// Reorders the caller's collection in place, so the row numbers follow the sorted
			// order.
			SortByAttribute(ids, "Name");
			Database db = HostApplicationServices.WorkingDatabase;
			using Transaction tr = db.TransactionManager.StartTransaction();
			for (int i = 0; i < ids.Count; i++)
			{
				BlockReference blk = tr.GetObject(ids[i], OpenMode.ForRead) as BlockReference;
				// Ids that are not block references are skipped but still use up their number, so
				// STT can have gaps.
				if (blk is null) continue;
				List<string> rr = new List<string>();
				List<string> fr = new List<string>();
				foreach (string h in head)
				{
					var hU = h.ToUpper();
					bool inName = false;
					if (hU == "STT")
					{
						// Numbers are zero-padded by the total count: with 9 ids the first is "1",
						// with 25 it is "01", with 150 it is "001".
						rr.Add((i + 1).ToString(ids.Count >= 100 ? "000" : (ids.Count >= 10 ? "00" : "0")));
						fr.Add((i + 1).ToString(ids.Count >= 100 ? "000" : (ids.Count >= 10 ? "00" : "0")));
					}
					else if (hU == "X")
					{
						rr.Add(blk.Position.X.ToString(pre));
						// The field reads the block's insertion point from its object id so the
						// cell follows the block if it moves; pt1, pt2 and pt4 in the three format
						// strings go with X, Y and Z.
						fr.Add("%<\\AcObjProp Object(%<\\_ObjId " + ids[i].OldIdPtr + ">%).InsertionPoint \\f \"%lu2%pt1%pr3\">%");
					}
					else if (hU == "Y")
					{
						rr.Add(blk.Position.Y.ToString(pre));
						fr.Add("%<\\AcObjProp Object(%<\\_ObjId " + ids[i].OldIdPtr + ">%).InsertionPoint \\f \"%lu2%pt2%pr3\">%");
					}
					else if (hU == "Z")
					{
						rr.Add(blk.Position.Z.ToString(pre));
						fr.Add("%<\\AcObjProp Object(%<\\_ObjId " + ids[i].OldIdPtr + ">%).InsertionPoint \\f \"%lu2%pt4%pr3\">%");
					}
					else
					{
						// Every attribute whose tag matches adds a cell, so a heading with no
						// matching attribute adds nothing, and a row can be shorter than the
						// heading list.
						foreach (ObjectId att in blk.AttributeCollection)
						{
							AttributeReference attref = tr.GetObject(att, OpenMode.ForRead) as AttributeReference;
							if (attref.Tag.ToUpper() == hU)
							{
								if (hU == "NAME") inName = true;
								rr.Add(attref.TextString);
								fr.Add("%<\\AcObjProp Object(%<\\_ObjId " + att.OldIdPtr + ">%).TextString>%");
							}
						}
					}
					// A NAME heading with no NAME attribute falls back to the block's own name,
					// with a field on the block's Name property.
					if (hU == "NAME" && !inName)
					{
						rr.Add(blk.RealName());
						fr.Add("%<\\AcObjProp Object(%<\\_ObjId " + ids[i].OldIdPtr + ">%).Name>%");
					}
				}
				Rows.Add(rr);
				fRows.Add(fr);
			}
			tr.Commit();
		}

		/// <summary>
		/// Sorting ObjectIdCollection by Attribute valie
		/// </summary>
		/// <param name="ids">ObjectIdCollection</param>
		/// <param name="att">Attribute tag</param>
		public static void SortByAttribute(ObjectIdCollection ids, string att)
		{
			// Collections of two or fewer ids are left in their current order.
			if (ids.Count > 2)
			{
				Database db = HostApplicationServices.WorkingDatabase;
				using (Transaction tr = db.TransactionManager.StartTransaction())
				{
					for (int i = 0; i < ids.Count - 1; i++)
					{
						BlockReference blk1 = tr.GetObject(ids[i], OpenMode.ForRead) as BlockReference;
						var blkp1 = new BlockProperties(tr, blk1);
						var att1 = blk1.Attribute(att);
						// Each attribute value is split into a text part and a number part, which
						// CInt turns into an integer for comparing.
						string ref1 = att1.GetNoneIncrement();
						string inc1 = att1.GetIncrement();
						int i1 = inc1.CInt();
						for (int j = i + 1; j < ids.Count; j++)
						{
							BlockReference blk2 = tr.GetObject(ids[j], OpenMode.ForRead) as BlockReference;
							var blkp2 = new BlockProperties(tr, blk2);
							var att2 = blk2.Attribute(att);
							string ref2 = att2.GetNoneIncrement();
							string inc2 = att2.GetIncrement();
							int i2 = inc2.CInt();
							bool change = false;
							// With equal text parts, the smaller number moves forward; with
							// different text parts, ids swap when ref1 sorts before ref2, so the
							// later-sorting text comes first.
							if (ref1 == ref2)
							{
								if (i1 > i2) change = true;
							}
							else change = string.Compare(ref1, ref2) < 0;
							if (change)
							{
								var id = ids[i];
								ids[i] = ids[j];
								ids[j] = id;
								// After a swap, position i holds the id from j, so its values
								// become the new basis for the remaining comparisons.
								ref1 = ref2;
								i1 = i2;
							}
						};

					}
					tr.Commit();
				}
			}
		}
	}
}
