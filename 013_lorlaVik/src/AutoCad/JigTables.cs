/*
 * Builds tables in the active AutoCAD drawing from tab-separated text or nested string lists,
 * either as a native Table object or as loose DBText and Line entities. The two CreateRealTable
 * overloads fill a Table row by row, pick each cell's alignment from whether its text reads as an
 * integer, a decimal number or neither, and size columns from the longest text. The CreateTable
 * overloads and CreateFieldsTable share one layout scheme. They split text into rows and
 * tab-separated cells and add a row-number column. They measure each evaluated text and widen
 * columns in fixed steps. Then they turn row heights and column widths into running offsets and
 * place every text and grid line relative to pt, which is the grid's top-left corner. Only
 * CreateFieldsTable adds entities to a drawing, inside the caller's transaction; the other methods
 * return objects not yet added to any block.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;


namespace lorlaVik.AutoCad
{
    /// <summary>
    /// Holds only static methods; no state is kept between calls.
    /// </summary>
    public class JigTables
    {
        /// <summary>
        /// Fills a native Table from a list of rows, with an optional title row and a tab-separated
        /// header row above the data. The column count comes from the first data row. When fresult
        /// is given and the UseField setting is on, cells show fresult's text, while widths and
        /// alignment are still worked out from contents. For example, title "T", header "A\tB" and
        /// three rows of two values give a 5 by 2 table: title at row 0, headers at row 1, data
        /// from row 2.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.Table CreateRealTable(Point3d pt, List<List<string>> contents, List<List<string>> fresult, string header, string title, string kpath)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;

            // Every size below scales with this height: rows are 3 text heights tall, title and
            // header rows 4, and columns at least 10.
            double textsize = Regs.Get(kpath, "TextHeight", 1.0);
            bool hasField = Regs.Get(kpath, "UseField", true);
            int r = contents.Count;
            int c = contents[0].Count;

            Autodesk.AutoCAD.DatabaseServices.Table tb = new Autodesk.AutoCAD.DatabaseServices.Table();
            tb.Position = pt;
            tb.TableStyle = db.Tablestyle;
            // One extra row each for a non-empty title and header; with both present and 5 data
            // rows this is SetSize(7, c).
            tb.SetSize(r + (header != "" ? 1 : 0) + (title != "" ? 1 : 0), c);
            tb.SetRowHeight(3 * textsize);

            int x = 0;
            if (title != "")
            {
                tb.Rows[x].Height = (4 * textsize);
                tb.Cells[x, 0].TextHeight = (textsize * 1.5);
                tb.Cells[x, 0].TextString = title;
                tb.Cells[x, 0].Alignment = CellAlignment.MiddleCenter;
                x++;
            }
            else tb.Rows[0].Style = "Data";

            if (header != "")
            {
                tb.Rows[x].Height = (4 * textsize);
                string[] headers = header.Split('\t');
                // Header cells beyond the column count are dropped, and missing ones leave their
                // cells blank.
                for (int i = 0; (i < headers.Length) && (i < c); i++)
                {
                    tb.Cells[x, i].TextHeight = textsize;
                    tb.Cells[x, i].TextString = headers[i];
                    tb.Cells[x, i].Alignment = CellAlignment.MiddleCenter;
                }
                x++;
            }

            DoubleCollection dlength = new DoubleCollection();
            // Longest text per column, in characters, measured from contents only; title and
            // header text do not count.
            for (int id = 0; id < c; id++) dlength.Add(0);

            for (int ic = 0; ic < r; ic++)
            {
                string[] contentt = contents[ic].ToArray();
                for (int iz = 0; (iz < c) && (iz < contentt.Length); iz++)
                {
                    // x now counts the title and header rows, so data row ic lands at table row x
                    // + ic.
                    Cell cel = tb.Cells[x + ic, iz];
                    cel.TextHeight = textsize;
                    try
                    {
                        // fresult must have at least as many rows and cells as contents. An index
                        // outside it throws here, before the length, margins and alignment are
                        // set, and the catch below logs the message and moves on to the next cell.
                        cel.TextString = hasField && fresult != null ? fresult[ic][iz] : contentt[iz];
                        if (dlength[iz] < contentt[iz].Length) dlength[iz] = contentt[iz].Length;
                        cel.Borders.Horizontal.Margin = textsize;
                        cel.Borders.Vertical.Margin = textsize;
                        // The integer test runs first, so a value that passes it is centred even
                        // if the decimal test would also pass; other numbers go right and plain
                        // text goes left.
                        if (Maths.IsInteger(contentt[iz]))
                        {
                            cel.Alignment = CellAlignment.MiddleCenter;
                        }
                        else if (Maths.IsDouble(contentt[iz]))
                        {
                            cel.Alignment = CellAlignment.MiddleRight;
                        }
                        else
                        {
                            cel.Alignment = CellAlignment.MiddleLeft;
                        }
                    }
                    catch (System.Exception exc)
                    {
                        EDs.Princ("CreateTable:" + exc.Message, "");
                    }
                }
            }
            for (int ir = 0; ir < c; ir++)
            {
                // A column is 1.5 text widths per character, rounded up, but never narrower than
                // 10 text heights. With textsize 2 and a longest text of 10 characters: ceil(15) *
                // 2 = 30, which beats the minimum of 20; with 4 characters, ceil(6) * 2 = 12, so
                // the minimum of 20 is used.
                tb.Columns[ir].Width = Math.Max(10 * textsize, (Math.Ceiling(dlength[ir] * 1.5) * textsize));
            }

            if (title != "") tb.Cells[0, 0].Alignment = CellAlignment.MiddleCenter;
            // Nothing here appends the table to a block; it is returned after its layout is
            // generated.
            tb.GenerateLayout();
            // The layer name is read from the TextLayer setting under kpath, with "0" as the
            // fallback.
            tb.SetLayer(kpath, "TextLayer", "0");
            return tb;
        }

        /// <summary>
        /// Fills a native Table from one newline-separated string whose cells are tab-separated.
        /// Title, header and contents are joined into one list of lines, so each table row maps to
        /// exactly one line. With stt on, an extra first column numbers the data rows. Column
        /// widths are measured only when a title is present; otherwise every column gets the
        /// minimum width of 10 text heights.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.Table CreateRealTable(Point3d pt, string contents, string header, string title, string keypath, bool stt = true)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;

            double textsize = Regs.Get(keypath, "TextHeight", 1.0);
            // Example: title "T", header "A\tB", contents "1\t2\n3\t4" gives content = ["T",
            // "A\tB", "1\t2", "3\t4"], so r = 4 and, with stt, c = 3.
            string[] content = ((title != "" ? title + "\n" : "") + (header != "" ? header + "\n" : "") + contents).Split('\n');
            // The column count comes from the header, or from the first line when there is no
            // header; lines with more cells are cut off at c.
            string[] headerr = header != "" ? header.Split('\t') : content[0].Split('\t');
            int r = content.Length;
            int c = headerr.Length + (stt ? 1 : 0);
            // stitle is the header's row index: 1 below a title, 0 without one, and -1 when there
            // is no header, so no row then gets header treatment.
            int stitle = header != "" ? (title != "" ? 1 : 0) : -1;

            Autodesk.AutoCAD.DatabaseServices.Table tb = new Autodesk.AutoCAD.DatabaseServices.Table();
            tb.Position = pt;
            tb.TableStyle = db.Tablestyle;
            tb.SetSize(r, c);
            tb.SetRowHeight(3 * textsize);
            if (title != "") tb.Rows[0].Height = (4 * textsize);

            DoubleCollection dlength = new DoubleCollection();
            for (int id = 0; id < c; id++) dlength.Add(0);

            for (int ic = 0; ic < r; ic++)
            {
                // The row number is prefixed before splitting, so every cell below the title
                // shifts one column right. c includes that extra column.
                int first = title != "" ? 1 : 0;
                // In the example above (first = 1), row 1 becomes "STT\tA\tB", row 2 "01\t1\t2"
                // and row 3 "02\t3\t4". Without a header, the first content line gets the "STT"
                // label.
                if (stt && ic >= first) content[ic] = (ic == first ? "STT\t" : (ic - first).ToString("00") + "\t") + content[ic];
                string[] contentt = content[ic].Split('\t');
                // The header row is 6 text heights tall; the title row was set to 4 before the
                // loop.
                if (ic == stitle) tb.Rows[ic].Height = (6 * textsize);
                for (int iz = 0; (iz < c) && (iz < contentt.Length); iz++)
                {
                    tb.Cells[ic, iz].TextHeight = textsize;
                    tb.Cells[ic, iz].TextString = contentt[iz];
                    if (title != "")
                    {
                        // The title row never counts, and the header counts only 0.15 of its
                        // length. For example, header "Description" (11 characters) records 1.65,
                        // which a 2-character data cell in the same column then overrides.
                        if (ic != 0 && dlength[iz] < contentt[iz].Length) dlength[iz] = contentt[iz].Length * (ic == stitle ? 0.15 : 1);
                    }
                    tb.Cells[ic, iz].Borders.Horizontal.Margin = textsize;
                    tb.Cells[ic, iz].Borders.Vertical.Margin = textsize;
                    // The header row is centred whatever its text.
                    if (stitle == ic || Maths.IsInteger(contentt[iz]))
                    {
                        tb.Cells[ic, iz].Alignment = CellAlignment.MiddleCenter;
                    }
                    else if (Maths.IsDouble(contentt[iz]))
                    {
                        tb.Cells[ic, iz].Alignment = CellAlignment.MiddleRight;
                    }
                    else
                    {
                        tb.Cells[ic, iz].Alignment = CellAlignment.MiddleLeft;
                    }
                }
            }
            for (int ir = 0; ir < c; ir++)
            {
                tb.Columns[ir].Width = Math.Max(10 * textsize, (Math.Ceiling(dlength[ir] * 1.5) * textsize));
            }

            if (title != "") tb.Cells[0, 0].Alignment = CellAlignment.MiddleCenter;
            tb.GenerateLayout();
            return tb;
        }

        //Tạo bảng DBtext
        public static DBObjectCollection CreateTable(Point3d pt, string contents, string header, string title, string keypath, bool stt = true, Database dtb = null)
        {
            // Draws a grid table as separate DBText and Line entities and returns them without
            // adding them to any block. Entities use the layer from the TextLayer setting, created
            // or fetched in dtb, the TextStyle style when it is found, and colour index 256
            // (ByLayer). A non-empty title is centred above pt, and the grid hangs down and to the
            // right of pt.
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;

            if (dtb == null) dtb = HostApplicationServices.WorkingDatabase;

            double textsize = Regs.Get(keypath, "TextHeight", 1.0);
            // The layer is created or fetched in dtb, and the text style is looked up in dtb as
            // well.
            ObjectId layerObject = dtb.AddLayer(Regs.Get(keypath, "TextLayer", "0"));
            ObjectId style = dtb.Search(Regs.Get(keypath, "TextStyle", "Standard"), TBType.TextStyle);
            DBObjectCollection col = new DBObjectCollection();

            string[] content = ((header != "" ? header + "\n" : "") + contents).Split('\n');
            string[] headers = header != "" ? header.Split('\t') : content[0].Split('\t');
            int r = content.Length;
            // There is always one extra column for row numbers. With stt false it still exists and
            // stays empty unless a row has more cells than the header.
            int c = headers.Length + 1;
            DBText[,] texts = new DBText[r, c];
            DoubleCollection columnlength = new DoubleCollection();
            DoubleCollection rowlength = new DoubleCollection();

            // Each row is 2 text heights tall, and column widths grow in steps of cc = 2.5 text
            // heights.
            double rcr = 2 * textsize;
            double cc = 2.5 * textsize;

            for (int id = 0; id < c; id++) columnlength.Add(cc);
            DoubleCollection rcs = new DoubleCollection();
            DoubleCollection rco = new DoubleCollection();
            for (int i = 0; i < r; i++)
            {
                rcs.Add(rcr);
            }
            for (int i = 0; i < r; i++)
            {
                rco.Add(rcr);
            }
            for (int i = 1; i < r; i++)
            {
                rco[i] = rco[i] + rco[i - 1];
            }
            // rco becomes running row offsets. With r = 3 and textsize 1: [2, 4, 6], then a
            // leading 0 gives [0, 2, 4, 6]. rco[ir] is the top of row ir and rco[r] the bottom of
            // the grid.
            rco.Insert(0, 0);

            for (int ic = 0; ic < r; ic++)
            {
                // "00" pads to two digits, so row 1 becomes "01", while row 123 stays "123". Row 0
                // gets the "STT" label whether it is the header or the first content line.
                if(stt) content[ic] = (ic == 0 ? "STT\t" : ic.ToString("00") + "\t") + content[ic];
                string[] contentt = content[ic].Split('\t');
                for (int iz = 0; iz < c; iz++)
                {
                    // Empty or missing cells leave a null slot, so no text is drawn there in the
                    // second pass.
                    if (iz >= contentt.Length || contentt[iz] == "") continue;
                    DBText t1 = new DBText();
                    if (style != ObjectId.Null) t1.TextStyleId = style;
                    t1.LayerId = layerObject;
                    t1.ColorIndex = 256;
                    // The cell text goes through a Field that is evaluated before the width is
                    // measured.
                    Field v2 = new Field(contentt[iz]);
                    v2.Evaluate();
                    t1.SetField(v2);
                    t1.Height = textsize;
                    double twidth2 = t1.ExtendWidth();
                    // The position is provisional; real placement waits for the second pass, once
                    // all column widths are known.
                    t1.Position = pt;
                    // A column widens to 1.3 times the widest text, rounded up to whole steps of
                    // cc. With textsize 1, a text 4 wide needs 5.2, so ceil(5.2 / 2.5) = 3 steps,
                    // which is 7.5.
                    if (columnlength[iz] < twidth2 * 1.3) columnlength[iz] = (Math.Ceiling(1.3 * twidth2 / cc) * cc);
                    texts[ic, iz] = t1;
                }
            }

            for (int id = 0; id < c; id++) rowlength.Add(columnlength[id]);
            for (int i = 1; i < c; i++)
            {
                rowlength[i] = rowlength[i] + rowlength[i - 1];
            }
            // rowlength becomes the columns' left edges. For widths [2.5, 7.5, 5] it ends as [0,
            // 2.5, 10, 15]; rowlength[c] is the total grid width.
            rowlength.Insert(0, 0);

            for (int ir = 0; ir < r; ir++)
            {
                // A top border for each row; the single bottom border and the right border are
                // added once, while row 0 is processed.
                Line line1 = new Line(new Point3d(pt.X, pt.Y - rco[ir], 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[ir], 0));
                line1.LayerId = layerObject;
                line1.ColorIndex = 256;
                col.Add(line1);
                if (ir == 0)
                {
                    if(title != "")
                    {
                        DBText t3 = new DBText();
                        t3.Height = textsize;
                        t3.TextString = title;
                        if (style != ObjectId.Null) t3.TextStyleId = style;
                        t3.LayerId = layerObject;
                        t3.ColorIndex = 256;
                        double twidth3 = t3.ExtendWidth();
                        double theight3 = t3.ExtendHeight();
                        // Anchor p1 sits at the grid's horizontal centre, one text height above
                        // pt. Once the centre and middle modes are set, AlignmentPoint p1 is the
                        // placement point, and Position p2 is the estimated lower-left corner.
                        Point3d p1 = new Point3d(pt.X + 0.5 * rowlength[c], pt.Y + theight3, 0);
                        Point3d p2 = new Point3d(p1.X - 0.5 * twidth3, p1.Y - 0.5 * theight3, 0);
                        t3.Position = p1;
                        t3.VerticalMode = TextVerticalMode.TextVerticalMid;
                        t3.HorizontalMode = TextHorizontalMode.TextCenter;
                        t3.Position = p2;
                        t3.AlignmentPoint = p1;
                        col.Add(t3);
                    }
                    Line li1 = new Line(new Point3d(pt.X + rowlength[c], pt.Y, 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[r], 0));
                    li1.LayerId = layerObject;
                    li1.ColorIndex = 256;
                    col.Add(li1);
                    Line line0 = new Line(new Point3d(pt.X, pt.Y - rco[r], 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[r], 0));
                    line0.LayerId = layerObject;
                    line0.ColorIndex = 256;
                    col.Add(line0);
                }
                for (int ic = 0; ic < c; ic++)
                {
                    if (texts[ir, ic] == null) continue;
                    DBText t = texts[ir, ic];
                    double twidth = t.ExtendWidth();
                    double theight = t.ExtendHeight();
                    Point3d p1 = pt;
                    Point3d p2 = pt;
                    t.VerticalMode = TextVerticalMode.TextVerticalMid;
                    double num = 0;
                    // Centring applies to the header row and to column 0 when stt is on or when
                    // row 0's text in that column reads "STT" or "ORDER", ignoring case.
                    if ((ir == 0 && header != "") || (ic == 0 && (stt || (texts[0, ic] != null && (texts[0, ic].TextString.ToUpper() == "STT" || texts[0, ic].TextString.ToUpper() == "ORDER")))))
                    {
                        t.HorizontalMode = TextHorizontalMode.TextCenter;
                        // Anchor at the column's middle and the row's vertical centre. With pt at
                        // (0, 0) and textsize 1, row 2 and a column spanning 10 to 15 give p2 =
                        // (12.5, -5).
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.5 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X - 0.5 * twidth, p2.Y - 0.5 * theight, 0);
                    }
                    else if (double.TryParse(t.TextString, out num))
                    {
                        t.HorizontalMode = TextHorizontalMode.TextRight;
                        // Numbers are right-aligned to a point 90% across the column, leaving a
                        // 10% margin on the right.
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.9 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X - twidth, p2.Y - 0.5 * theight, 0);
                    }
                    else
                    {
                        t.HorizontalMode = TextHorizontalMode.TextLeft;
                        // Text is left-aligned from a point 10% across the column.
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.1 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X, p2.Y - 0.5 * theight, 0);
                    }
                    t.Position = p1;
                    t.AlignmentPoint = p2;
                    if (ir == 0)
                    {
                        // A column's left border is drawn only when row 0 has text in that column,
                        // because empty slots are skipped before reaching here.
                        Line lie = new Line(new Point3d(pt.X + rowlength[ic], pt.Y, 0), new Point3d(pt.X + rowlength[ic], pt.Y - rco[r], 0));
                        lie.LayerId = layerObject;
                        lie.ColorIndex = 256;
                        col.Add(lie);
                    }
                    col.Add(texts[ir, ic]);
                }
            }
            return col;
        }

        //Tạo bảng DBtext
        public static DBObjectCollection CreateTable(Point3d pt, string contents, ref string retcontents, string header, int sort = 1, double textsize = 1, bool stt = true)
        {
            // Same layout as the database-bound CreateTable, but with no layer, style or colour
            // set, an explicit textsize, an optional sort on one column, and the table's final
            // text written back to retcontents.
            string retcontent = "";
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            DBObjectCollection col = new DBObjectCollection();

            string[] content = ((header != "" ? header + "\n" : "") + contents).Split('\n');
            string[] headers = header != "" ? header.Split('\t') : content[0].Split('\t');
            int r = content.Length;
            int c = headers.Length + 1;
            DBText[,] texts = new DBText[r, c];
            DoubleCollection columnlength = new DoubleCollection();
            DoubleCollection rowlength = new DoubleCollection();

            double rcr = 2 * textsize;
            double cc = 2.5 * textsize;

            for (int id = 0; id < c; id++) columnlength.Add(cc);
            DoubleCollection rcs = new DoubleCollection();
            DoubleCollection rco = new DoubleCollection();
            for (int i = 0; i < r; i++)
            {
                rcs.Add(rcr);
            }
            for (int i = 0; i < r; i++)
            {
                rco.Add(rcr);
            }
            for (int i = 1; i < r; i++)
            {
                rco[i] = rco[i] + rco[i - 1];
            }
            rco.Insert(0, 0);

            for (int ic = 0; ic < r; ic++)
            {
                if (stt) content[ic] = (ic == 0 ? "STT\t" : ic.ToString("00") + "\t") + content[ic];
                string[] contentt = content[ic].Split('\t');
                for (int iz = 0; iz < c; iz++)
                {
                    if (iz >= contentt.Length || contentt[iz] == "") continue;
                    DBText t1 = new DBText();
                    Field v2 = new Field(contentt[iz]);
                    v2.Evaluate();
                    t1.SetField(v2);
                    t1.Height = textsize;
                    double twidth2 = t1.ExtendWidth();
                    t1.Position = pt;
                    if (columnlength[iz] < twidth2 * 1.3) columnlength[iz] = (Math.Ceiling(1.3 * twidth2 / cc) * cc);
                    texts[ic, iz] = t1;
                }
            }
            //Mét sort theo cột hàng
            if (sort > 0 && sort < c)
            {
                // sort is a column index into the prefixed grid, so with stt on, column 1 is the
                // first user column; 0 or any index of c or more skips sorting. Whole rows swap
                // from column 1 onward whenever the earlier text compares greater than or equal,
                // which gives ascending order by string.Compare. Row 0 and column 0 never move, so
                // the numbering stays in sequence. Because the comparison is textual, "10" sorts
                // before "9". Rows with no text in the sort column stay where they are.
                for (int r0 = 1; r0 < r - 1; r0++)
                {
                    if (texts[r0, sort] == null) continue;
                    for (int r1 = r0 + 1; r1 < r; r1++)
                    {
                        if (texts[r1, sort] == null) continue;
                        if (string.Compare(texts[r0, sort].TextString, texts[r1, sort].TextString) >= 0)
                        {
                            for (int r2 = 1; r2 < c; r2++)
                            {
                                DBText r3 = texts[r0, r2];
                                texts[r0, r2] = texts[r1, r2];
                                texts[r1, r2] = r3;
                            }
                        }
                    }
                }
            }

            for (int id = 0; id < c; id++) rowlength.Add(columnlength[id]);
            for (int i = 1; i < c; i++)
            {
                rowlength[i] = rowlength[i] + rowlength[i - 1];
            }
            rowlength.Insert(0, 0);

            for (int ir = 0; ir < r; ir++)
            {
                string ln = "";
                Line line1 = new Line(new Point3d(pt.X, pt.Y - rco[ir], 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[ir], 0));
                col.Add(line1);
                
                if (ir == 0)
                {
                    Line li1 = new Line(new Point3d(pt.X + rowlength[c], pt.Y, 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[r], 0));
                    col.Add(li1);
                    Line line0 = new Line(new Point3d(pt.X, pt.Y - rco[r], 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[r], 0));
                    col.Add(line0);
                }
                for (int ic = 0; ic < c; ic++)
                {
                    if (texts[ir, ic] == null) continue;
                    DBText t = texts[ir, ic];
                    double twidth = t.ExtendWidth();
                    double theight = t.ExtendHeight();
                    Point3d p1 = pt;
                    Point3d p2 = pt;
                    t.VerticalMode = TextVerticalMode.TextVerticalMid;
                    double num = 0;
                    if ((ir == 0 && header != "") || (ic == 0 && (stt || texts[0, ic]?.TextString.ToUpper() == "STT" || texts[0, ic]?.TextString.ToUpper() == "ORDER")))
                    {
                        t.HorizontalMode = TextHorizontalMode.TextCenter;
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.5 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X - 0.5 * twidth, p2.Y - 0.5 * theight, 0);
                    }
                    else if (double.TryParse(t.TextString, out num))
                    {
                        t.HorizontalMode = TextHorizontalMode.TextRight;
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.9 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X - twidth, p2.Y - 0.5 * theight, 0);
                    }
                    else
                    {
                        t.HorizontalMode = TextHorizontalMode.TextLeft;
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.1 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X, p2.Y - 0.5 * theight, 0);
                    }
                    t.Position = p1;
                    t.AlignmentPoint = p2;
                    if (ir == 0)
                    {
                        Line lie = new Line(new Point3d(pt.X + rowlength[ic], pt.Y, 0), new Point3d(pt.X + rowlength[ic], pt.Y - rco[r], 0));
                        col.Add(lie);
                    }
                    col.Add(texts[ir, ic]);
                    // The rebuilt line joins the row's drawn texts in display order, including the
                    // row number. Empty cells are skipped, so they leave no tab placeholder.
                    ln = ln + (ln == "" ? "" : "\t") + t.TextString;
                }
                retcontent = retcontent + (retcontent == "" ? "" : "\n") + ln;
            }
            
            // The rows in retcontents follow the sorted order, one line per row, joined with
            // newlines.
            retcontents = retcontent;

            return col;
        }

        //Tạo bảng DBtext Field
        public static DBObjectCollection CreateFieldsTable(Transaction tr, Point3d pt, string contents, string header, double textsize = 1)
        {
            // Builds the same grid, but adds every entity to the working database's current space
            // inside tr, which the caller must have open and must commit. The row-number column is
            // always added, and row 0 and column 0 are always centred. The returned collection
            // holds only the grid lines, because the texts are appended directly as they are made.
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;

            // The current space is opened for write; the final true forces it open even on a
            // locked layer.
            BlockTableRecord bltrec = tr.GetObject(HostApplicationServices.WorkingDatabase.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;

            DBObjectCollection col = new DBObjectCollection();

            // The header is always prepended, even when empty. An empty header still takes the
            // first row, and the first content line then supplies the column count.
            string[] content = (header + "\n" + contents).Split('\n');
            // Because the header is always prepended, an empty header leaves content[0] empty, so
            // the column count comes from content[1], the first content line.
            string[] headers = header != "" ? header.Split('\t') : content[1].Split('\t');
            int r = content.Length;
            int c = headers.Length + 1;
            DBText[,] texts = new DBText[r, c];
            DoubleCollection columnlength = new DoubleCollection();
            DoubleCollection rowlength = new DoubleCollection();
            DoubleCollection rcs = new DoubleCollection();
            DoubleCollection rco = new DoubleCollection();

            double rcr = 2 * textsize;
            double cc = 2.5 * textsize;

            for (int id = 0; id < c; id++) columnlength.Add(cc);
            for (int i = 0; i < r; i++)
            {
                rcs.Add(rcr);
            }
            for (int i = 0; i < r; i++)
            {
                rco.Add(rcr);
            }
            for (int i = 1; i < r; i++)
            {
                rco[i] = rco[i] + rco[i - 1];
            }
            rco.Insert(0, 0);

            for (int ic = 0; ic < r; ic++)
            {
                // Unlike the other methods, numbering is unconditional: row 0 is labelled "STT"
                // and later rows "01", "02" and so on.
                content[ic] = (ic == 0 ? "STT" : ic.ToString("00")) + "\t" + content[ic];
                string[] contentt = content[ic].Split('\t');
                for (int iz = 0; iz < c; iz++)
                {
                    if (iz >= contentt.Length || contentt[iz] == "") continue;

                    DBText t1 = new DBText();
                    // Each text is appended and registered with tr before its field is set, and
                    // the Field object is then registered with tr as well.
                    bltrec.AppendEntity(t1);
                    tr.AddNewlyCreatedDBObject(t1, true);
                    Field v2 = new Field(contentt[iz]);
                    v2.Evaluate();
                    t1.SetField(v2);
                    tr.AddNewlyCreatedDBObject(v2, true);
                    t1.Height = textsize;

                    double twidth2 = t1.ExtendWidth();
                    t1.Position = pt;
                    if (columnlength[iz] < twidth2 * 1.3) columnlength[iz] = (Math.Ceiling(1.3 * twidth2 / cc) * cc);
                    texts[ic, iz] = t1;
                }
            }

            for (int id = 0; id < c; id++) rowlength.Add(columnlength[id]);
            for (int i = 1; i < c; i++)
            {
                rowlength[i] = rowlength[i] + rowlength[i - 1];
            }
            rowlength.Insert(0, 0);

            for (int ir = 0; ir < r; ir++)
            {
                Line line1 = new Line(new Point3d(pt.X, pt.Y - rco[ir], 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[ir], 0));
                col.Add(line1);

                if (ir == 0)
                {
                    Line li1 = new Line(new Point3d(pt.X + rowlength[c], pt.Y, 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[r], 0));
                    col.Add(li1);

                    Line li2 = new Line(new Point3d(pt.X, pt.Y - rco[r], 0), new Point3d(pt.X + rowlength[c], pt.Y - rco[r], 0));
                    col.Add(li2);
                }
                for (int ic = 0; ic < c; ic++)
                {
                    if (texts[ir, ic] == null) continue;

                    DBText t = texts[ir, ic];
                    double twidth = t.ExtendWidth();
                    double theight = t.ExtendHeight();
                    Point3d p1 = pt;
                    Point3d p2 = pt;
                    t.VerticalMode = TextVerticalMode.TextVerticalMid;
                    double num = 0;
                    // Row 0 and the row-number column are centred even when row 0 came from an
                    // empty header.
                    if (ir == 0 || ic == 0)
                    {
                        t.HorizontalMode = TextHorizontalMode.TextCenter;
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.5 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X - 0.5 * twidth, p2.Y - 0.5 * theight, 0);
                    }
                    else if (double.TryParse(t.TextString, out num))
                    {
                        t.HorizontalMode = TextHorizontalMode.TextRight;
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.9 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X - twidth, p2.Y - 0.5 * theight, 0);
                    }
                    else
                    {
                        t.HorizontalMode = TextHorizontalMode.TextLeft;
                        p2 = new Point3d(pt.X + rowlength[ic] + 0.1 * columnlength[ic], pt.Y - rco[ir] - 0.5 * rcs[ir], 0);
                        p1 = new Point3d(p2.X, p2.Y - 0.5 * theight, 0);
                    }
                    t.Position = p1;
                    t.AlignmentPoint = p2;
                    if (ir == 0)
                    {
                        Line lie = new Line(new Point3d(pt.X + rowlength[ic], pt.Y, 0), new Point3d(pt.X + rowlength[ic], pt.Y - rco[r], 0));
                        col.Add(lie);
                    }
                }
            }
            // col holds only Line entities here, so this loop appends the grid lines; the texts
            // are already in the current space.
            foreach (DBObject obj in col)
            {
                bltrec.AppendEntity(obj as Entity);
                tr.AddNewlyCreatedDBObject(obj, true);
            }
            return col;
        }
    }
}
