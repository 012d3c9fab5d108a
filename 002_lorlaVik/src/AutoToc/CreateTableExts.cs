/*
 * Builds a drawing-list table in AutoCAD in two ways. CreateRealTable returns one native Table
 * entity. CreateTable returns loose MText cells and Line borders in a DBObjectCollection, which
 * nothing here adds to a database. Both read the text style, text height and text layer from
 * registry settings under a key path. Both take per-column alignment letters from
 * MyCommands.CurrentWDS, with column 0 forced to "C". Both size each column from the longest line
 * of its cell text times the text height. When usefield is set, cells show the parallel field
 * strings instead of the plain ones.
 */
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

using AcAp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using AcDb = Autodesk.AutoCAD.DatabaseServices;

namespace AutoToc;
internal static class CreateTableExts
{
    /// <summary>
    /// Lays out an optional title row, a header row when header has items, then one row per
    /// contents entry. Column widths are tracked as character counts and converted to drawing units
    /// once all cells are filled.
    /// </summary>
    public static AcDb.Table CreateRealTable(Point3d pt, bool usefield, List<List<string>> contents, List<List<string>> fcontents, List<List<AcDb.ObjectId>> idss, List<string> header, string title, string kpath)
    {
        Autodesk.AutoCAD.ApplicationServices.Document doc = AcAp.DocumentManager.MdiActiveDocument;
        AcDb.Database db = doc.Database;
        // The style name comes from the global Defs.kpath, not from the kpath argument. If adding
        // it yields a null id, the "Standard" style is used instead.
        AcDb.ObjectId textStyle = db.AddTextStyle(Regs.Get<string>(Defs.kpath, "TextStyle", "MIVELIA.GKBD.TextStyle"), "times.ttf");
        if (textStyle == AcDb.ObjectId.Null) textStyle = AutoCad.Tbls.Search(db, "Standard", TBType.TextStyle);
        double textheight = Regs.Get<double>(kpath, "TextHeight", 1);
        int nrow = contents.Count;
        int ncol = contents.Max(x => x.Count);
        if (header != null && header.Count > 0) ncol = Math.Max(ncol, header.Count);
        AcDb.Table table = new AcDb.Table()
        {
            Position = pt,
            TableStyle = db.Tablestyle,
        };
        // For example, 4 data rows with a header and a title give 6 rows, with ncol columns each.
        table.SetSize(nrow + (header.Count > 0 ? 1 : 0) + (title != "" ? 1 : 0), ncol);
        table.SetRowHeight(textheight * 3);
        int idx = 0;
        if (title != "")
        {
            table.Rows[idx].Height = textheight * 4;
            table.Cells[idx, 0].TextHeight = textheight * 1.5;
            table.Cells[idx, 0].TextString = title;
            table.Cells[idx, 0].Alignment = AcDb.CellAlignment.MiddleCenter;
            if (textStyle != AcDb.ObjectId.Null) table.Cells[idx, 0].TextStyleId = textStyle;
            ++idx;
        }
        else table.Rows[0].Style = "Data";
        List<double> widths = [];
        for (int i = 0; i < ncol; i++) widths.Add(5);

        List<string> wdskeys = [];
        if (MyCommands.CurrentWDS != null && MyCommands.CurrentWDS.WDS != null && MyCommands.CurrentWDS.WDS.Any())
        {
            wdskeys = MyCommands.CurrentWDS.WDS.Select(x => x.Alignment).ToList();
            // The leading "C" shifts the WDS alignments by one, so wdskeys[j] lines up with table
            // column j and column 0 is centred.
            wdskeys.Insert(0, "C");
        }
        if (header.Any())
        {
            table.Rows[idx].Height = textheight * 4;
            string[] _head = header.ToArray();
            for (int i = 0; i < _head.Length && i < ncol; i++)
            {
                // For a multi-line header, only the longest line counts, plus 2 characters of
                // margin.
                if (widths[i] < _head[i].Length) widths[i] = 2 + (_head[i].Any("\n") ? _head[i].Split("\n").Max(x => x.Length) : _head[i].Length);
                table.Cells[idx, i].TextHeight = textheight;
                table.Cells[idx, i].TextString = _head[i];
                table.Cells[idx, i].Alignment = AcDb.CellAlignment.MiddleCenter;
                if (textStyle != AcDb.ObjectId.Null) table.Cells[idx, i].TextStyleId = textStyle;
            }
            ++idx;
        }
        for (int i = 0; i < nrow; i++)
        {
            string[] _contents = contents[i].ToArray();
            // Uses the field row when one exists at this index; otherwise it falls back to the
            // plain row. A shorter field row is padded with the plain row's trailing cells.
            string[] _fcontents = fcontents != null && fcontents.Count > i ? fcontents[i].ToArray() : contents[i].ToArray();
            if (_fcontents.Length < _contents.Length) _fcontents = _fcontents.Concat(_contents.Skip(_fcontents.Length)).ToArray();
            for (int j = 0; j < ncol && j < _contents.Length; j++)
            {
                table.Cells[idx + i, j].TextHeight = textheight;
                if (textStyle != AcDb.ObjectId.Null) table.Cells[idx + i, j].TextStyleId = textStyle;
                table.Cells[idx + i, j].TextString = usefield ? _fcontents[j] : _contents[j];
                // For example, "Sheet A-01" (10 chars) raises a width of 5 to 15 characters.
                if (widths[j] < _contents[j].Length) widths[j] = 5 + (_contents[j].Any("\n") ? _contents[j].Split("\n").Max(x => x.Length) : _contents[j].Length);
                // Columns marked "C", or integer text, are centred. Columns marked "R", or decimal
                // text, are right-aligned. Anything else is left-aligned.
                if ((wdskeys.Count > j && wdskeys[j].Any("C")) || _contents[j].IsInteger())
                    table.Cells[idx + i, j].Alignment = AcDb.CellAlignment.MiddleCenter;
                else if ((wdskeys.Count > j && wdskeys[j].Any("R")) || _contents[j].IsDouble())
                    table.Cells[idx + i, j].Alignment = AcDb.CellAlignment.MiddleRight;
                else
                {
                    table.Cells[idx + i, j].Alignment = AcDb.CellAlignment.MiddleLeft;
                    // Left-aligned cells get an MText paragraph indent prefix, so the text sits
                    // off the left and right cell borders.
                    table.Cells[idx + i, j].TextString = "\\pxl1,r1;" + (usefield ? _fcontents[j] : _contents[j]);
                }
            }
        }
        // With text height 2.5 and a width of 15 characters, the column becomes 37.5; the floor is
        // 5 text heights.
        for (int j = 0; j < ncol; j++) table.Columns[j].Width = Math.Max(5 * textheight, Math.Ceiling(widths[j]) * textheight);
        if (title != "")
        {
            table.Cells[0, 0].Alignment = AcDb.CellAlignment.MiddleCenter;
        }
        table.GenerateLayout();
        table.SetLayer(kpath, "TextLayer");
        return table;
    }

    /// <summary>
    /// Draws the table as separate entities placed from pt at the top-left. The header becomes row
    /// 0. If stt is set, a numbering cell is prepended to every row. rheight receives the uniform
    /// row height.
    /// </summary>
    public static AcDb.DBObjectCollection CreateTable(Point3d pt, bool usefield, List<List<string>> _contents, List<List<string>> _fcontents, List<List<AcDb.ObjectId>> idss, List<string> header, string title, string keypath, ref double rheight, bool stt = true)
    {
        AcDb.Database db = AcDb.HostApplicationServices.WorkingDatabase;
        AcDb.ObjectId textStyle = db.AddTextStyle(Regs.Get<string>(Defs.kpath, "TextStyle", "MIVELIA.GKBD.TextStyle"), "times.ttf");
        if (textStyle == AcDb.ObjectId.Null) textStyle = AutoCad.Tbls.Search(db, "Standard", TBType.TextStyle);
        double xepsbasic = Math.Max(0.001, Regs.Get<double>(keypath, "TextHeight", 1));
        AcDb.ObjectId layer = db.AddLayer(Regs.Get<string>(keypath, "TextLayer", "0"));
        AcDb.DBObjectCollection res = [];
        // Only the outer lists are copied; the row lists inside are the caller's own, so the stt
        // insertions below change them.
        List<List<string>> contents = _contents.Select(x => x).ToList();
        List<List<string>> fcontents = _fcontents.Select(x => x).ToList();
        contents.Insert(0, header);
        fcontents.Insert(0, header);
        // Inserts an empty id list directly into the caller's idss, keeping idss[i] aligned with
        // contents[i].
        idss.Insert(0, []);
        int nrow = contents.Count;
        int ncol = header.Count > 0 ? header.Count : contents.Max(x => x.Count);
        AcDb.MText[,] mt = new AcDb.MText[nrow, ncol];
        DoubleCollection dxs = [];
        double rowheight = xepsbasic * 3;
        // Finds the largest number of line breaks in any cell and grows every row to fit it. For
        // example, text height 2.5 and at most 2 breaks give 7.5 + 6 = 13.5.
        int alignCount = contents.Max(x => x.Max(x1 => x1.Count("\n", RegexOptions.IgnoreCase)));
        rowheight += 1.2 * alignCount * xepsbasic;
        List<double> widths = [];
        DoubleCollection wxs = new();
        List<string> wdskeys = [];
        if (MyCommands.CurrentWDS != null && MyCommands.CurrentWDS.WDS != null && MyCommands.CurrentWDS.WDS.Any())
        {
            wdskeys = MyCommands.CurrentWDS.WDS.Select(x => x.Alignment).ToList();
            wdskeys.Insert(0, "C");
        }
        for (int i = 0; i < ncol; i++)
        {
            wxs.Add(3);
            widths.Add(xepsbasic * 3);
        }
        DoubleCollection rowxs = new DoubleCollection();
        DoubleCollection rowys = new DoubleCollection();
        rheight = rowheight;
        for (int i = 0; i < nrow; i++) rowxs.Add(rowheight);
        for (int i = 0; i < nrow; i++) rowys.Add(rowheight);
        // Makes rowys cumulative; after the insert of 0 below, rowys[i] is the top offset of row i
        // and rowys[nrow] the total height. For example, row height 7.5 and 3 rows give 0, 7.5,
        // 15, 22.5.
        for (int i = 1; i < nrow; i++) rowys[i] += rowys[i - 1];
        rowys.Insert(0, 0);
        for (int i = 0; i < nrow; i++)
        {
            List<string> cons = contents[i];
            List<string> fcons = fcontents[i];
            List<AcDb.ObjectId> ids = idss[i];
            if (stt)
            {
                // Row 0 gets "STT" and data rows get two-digit numbers such as "01". The tab
                // follows each.
                cons.Insert(0, i == 0 ? "STT\t" : i.ToString("00") + "\t");
                fcons.Insert(0, i == 0 ? "STT\t" : i.ToString("00") + "\t");
            }
            for (int j = 0; j < ncol; j++)
            {
                // Cells past the end of a row, or with empty text, get no MText and stay null in
                // mt.
                if (j >= cons.Count || cons[j] == "") continue;
                if (wxs[j] < cons[j].Length) wxs[j] = cons[j].Any("\n") ? cons[j].Split("\n").Max(x => x.Length) : cons[j].Length;
                AcDb.MText tx = new AcDb.MText();
                if (textStyle != AcDb.ObjectId.Null) tx.TextStyleId = textStyle;
                tx.LayerId = layer;
                tx.ColorIndex = Color.BYLAYER;
                tx.Contents = "\\pxl1,pxr1;" + cons[j];
                tx.TextHeight = xepsbasic;
                tx.Height = xepsbasic * 3;
                // Column j maps to ids[j - 1], so column 0 carries no object link. Row 0 gets none
                // because its id list is empty.
                if (j > 0 && ids.Count >= j) tx.AddXdata("MIVELIA.ATOC.Cell", ids[j - 1]);
                tx.Location = pt;
                // The field version replaces the plain text only when the two strings differ.
                if (usefield && fcons[j] != cons[j])
                {
                    tx.Contents = "\\pxl1,r1;" + fcons[j];

                }
                // Database defaults are applied before measuring, so ExtendWidth reflects the real
                // style.
                tx.SetDatabaseDefaults(db);
                double dx = tx.ExtendWidth();
                // Keeps the widest measured text plus a margin of 5 text heights.
                widths[j] = Math.Max(widths[j], dx + 5 * xepsbasic);
                mt[i, j] = tx;
            }
        }
        // Takes the largest of the floor, the character estimate and the measured width. For
        // example, height 2.5, 8 chars (20) and measured 24.5 give 24.5.
        for (int j = 0; j < ncol; j++) wxs[j] = Maths.Max(5 * xepsbasic, Math.Ceiling(wxs[j]) * xepsbasic, widths[j]);
        for (int j = 0; j < ncol; j++) dxs.Add(wxs[j]);
        // dxs becomes the left offsets of the columns, with dxs[ncol] as the full table width.
        for (int j = 1; j < ncol; j++) dxs[j] += dxs[j - 1];
        dxs.Insert(0, 0);

        for (int i = 0; i < nrow; i++)
        {
            // Each row gets a full-width line at its top edge. The bottom border is added once, on
            // row 0.
            AcDb.Line line = new AcDb.Line(new Point3d(pt.X, pt.Y - rowys[i], 0), new Point3d(pt.X + dxs[ncol], pt.Y - rowys[i], 0))
            {
                LayerId = layer,
                ColorIndex = Color.BYLAYER,
            };
            res.Add(line);
            if (i == 0)
            {
                if (title != "")
                {
                    AcDb.MText tx = new AcDb.MText
                    {
                        Height = xepsbasic * 3,
                        TextHeight = xepsbasic * 1.5,
                        Contents = title,
                    };
                    if (textStyle != AcDb.ObjectId.Null) tx.TextStyleId = textStyle;
                    tx.LayerId = layer;
                    tx.ColorIndex = Color.BYLAYER;
                    double txw = tx.ExtendWidth();
                    double txh = tx.ExtendHeight();
                    // Centres the title horizontally over the table and lifts it above the top
                    // border by its own height.
                    Point3d pts = new Point3d(pt.X + dxs[ncol] * 0.5, pt.Y + txh, 0);
                    Point3d pte = new Point3d(pts.X - 0.5 * txw, pts.Y - 0.5 * txh, 0);
                    tx.Attachment = AcDb.AttachmentPoint.MiddleCenter;
                    tx.Location = pts;

                    res.Add(tx);
                }
                // Draws the right border and the bottom line.
                line = new AcDb.Line(new Point3d(pt.X + dxs[ncol], pt.Y, 0), new Point3d(pt.X + dxs[ncol], pt.Y - rowys[nrow], 0))
                {
                    LayerId = layer,
                    ColorIndex = Color.BYLAYER,
                };
                res.Add(line);
                line = new AcDb.Line(new Point3d(pt.X, pt.Y - rowys[nrow], 0), new Point3d(pt.X + dxs[ncol], pt.Y - rowys[nrow], 0))
                {
                    LayerId = layer,
                    ColorIndex = Color.BYLAYER,
                };
                res.Add(line);
            }
            for (int j = 0; j < ncol; j++)
            {
                if (mt[i, j] == null) continue;
                AcDb.MText tx = mt[i, j];
                double txw = tx.ExtendWidth();
                double txh = tx.ExtendHeight();
                Point3d pts = pt, pte = pt;
                tx.Attachment = AcDb.AttachmentPoint.MiddleLeft;
                double d = 0;
                // Centres column-marked "C" cells, every header cell, and the first column when
                // numbering is on or its header reads "STT" or "ORDER". Right-aligns "R" columns
                // and numeric text. Left-aligns the rest.
                if (wdskeys.Count > j && wdskeys[j].Any("C") || (i == 0 && header.Any()) || (j == 0 && (stt || mt[0, j].Text.ToUpper() == "STT" || mt[0, j].Text.ToUpper() == "ORDER")))
                {
                    tx.Attachment = AcDb.AttachmentPoint.MiddleCenter;
                    pte = new Point3d(pt.X + dxs[j] + 0.5 * wxs[j], pt.Y - rowys[i] - 0.5 * rowxs[i], 0);
                    pts = new Point3d(pte.X - 0.5 * txw, pte.Y - 0.5 * txh, 0);
                }
                else if (wdskeys.Count > j && wdskeys[j].Any("R") || double.TryParse(tx.Text, out d))
                {
                    tx.Attachment = AcDb.AttachmentPoint.MiddleRight;
                    pte = new Point3d(pt.X + dxs[j] + wxs[j], pt.Y - rowys[i] - 0.5 * rowxs[i], 0);
                    pts = new Point3d(pte.X - txw, pte.Y - 0.5 * txh, 0);
                }
                else
                {
                    pte = new Point3d(pt.X + dxs[j], pt.Y - rowys[i] - 0.5 * rowxs[i], 0);
                    pts = new Point3d(pte.X, pte.Y - 0.5 * txh, 0);
                }
                tx.Location = pte;
                // Each MText is boxed to its column width and its row height, so the attachment
                // point positions it within the cell.
                tx.Width = wxs[j];
                tx.Height = rowys[i + 1] - rowys[i];
                if (i == 0)
                {
                    // Vertical separators are drawn at the left edge of each column whose header
                    // cell exists, spanning the full height.
                    line = new AcDb.Line(new Point3d(pt.X + dxs[j], pt.Y, 0), new Point3d(pt.X + dxs[j], pt.Y - rowys[nrow], 0))
                    {
                        LayerId = layer,
                        ColorIndex = Color.BYLAYER,
                    };
                    res.Add(line);
                }
                res.Add(mt[i, j]);
            }


        }
        // The caller owns these objects and must append them to a space, or dispose of them.
        return res;
    }

}
