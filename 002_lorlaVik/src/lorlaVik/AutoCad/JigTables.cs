/*
 * Turns tab-separated, newline-delimited text into drawing tables in the active AutoCAD document,
 * with one row per line and one cell per tab-separated value. One method fills a native Table
 * object. The others lay out a grid by hand from DBText entities and Line segments: each column
 * widens to fit its widest text, and each text is centered, right-aligned for numbers or
 * left-aligned otherwise. Each builder can put a serial column in front, headed "STT" and filled
 * with two-digit row numbers. CreateRealTable and both CreateTable overloads return new objects
 * for the caller to add to a database, whereas CreateFieldsTable writes into the current space
 * inside the caller's transaction.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
namespace lorlaVik.AutoCad
{
    //----------------------------------------------
    public class JigTables
    {

        /// <summary>
        /// Builds an in-memory Table at pt from an optional title line, an optional header line and
        /// the content lines, in that order, and returns it without adding it to any database. The
        /// column count is the header's number of tab-separated values, or the first row's when
        /// header is empty, plus one when stt adds the serial column.
        /// </summary>
        public static Table CreateRealTable(Point3d pt, string contents, string header, string title, string keypath, bool stt = true)
        {
            var _Document = Application.DocumentManager.MdiActiveDocument;
            Database _Database = _Document.Database;
            Editor _Editor = _Document.Editor;
            // The text height is read from the keypath settings with 1.0 as default, and every row
            // height and column width below is a multiple of it.
            double height = Regs.Get(keypath, "TextHeight", 1.0, RegTFType.YesNo);

            // An empty title or header adds no row, so title "T", header "A\tB" and two content
            // lines give four entries. A trailing newline in contents gives an extra empty last
            // row.
            string[] rows2 = ((title != "" ? (title + "\n") : "") + (header != "" ? (header + "\n") : "") + contents).Split('\n');
            // With no header the column count comes from rows2[0], which is the title line
            // whenever a title is given.
            string[] titles = header != "" ? header.Split('\t') : rows2[0].Split('\t');
            int rows = rows2.Length;
            int cols = titles.Length + (stt ? 1 : 0);
            // headerrow is 0 for a header with no title, 1 for a header after a title, and -1 when
            // there is no header, so that no row gets header styling.
            int headerrow = header != "" ? (title == "" ? 0 : 1) : -1;

            Table table = new Table();
            table.Position = pt;
            // The new table takes the current table style of the active document's database.
            table.TableStyle = _Database.Tablestyle;
            table.SetSize(rows, cols);
            // Rows default to 3 text heights; the title row is set to 4, and the header row is
            // raised to 6 inside the loop.
            table.SetRowHeight(3 * height);
            if (title != "") table.Rows[0].Height = 4 * height;
            // wd holds each column's longest text length in characters. It stays 0 when title is
            // empty, because the update in the loop is guarded by title != "".
            DoubleCollection wd = new DoubleCollection();
            for (int i = 0; i < cols; i++) wd.Add(0.0);
            for (int r = 0; r < rows; r++)
            {
                // When stt is set, the first row after any title gets an "STT" cell and every later
                // row its index from there as two digits ("01", "02"…), shifting values one column right.
                if (stt && (title == "" || r != 0)) rows2[r] = (r == (title != "" ? 1 : 0) ? "STT" + "\t" : (title != "" ? r - 1 : r).ToString("00") + "\t") + rows2[r];
                string[] values = rows2[r].Split('\t');
                if (r == headerrow) table.Rows[r].Height = 6 * height;
                // Values beyond cols are dropped, and a short row leaves its trailing cells empty.
                for (int c = 0; c < cols && c < values.Length; c++)
                {
                    table.Cells[r, c].TextHeight = height;
                    table.Cells[r, c].TextString = values[c];
                    // Header lengths count at 0.15 per character. A 20-character heading sets wd
                    // to 3, and a later 4-character value then raises it to 4.
                    if (title != "" && r != 0 && wd[c] < values[c].Length) wd[c] = values[c].Length * (r == headerrow ? 0.15 : 1.0);
                    // Header cells and values that Maths.IsInteger accepts are centered; other
                    // values that Maths.IsDouble accepts are right-aligned, and the rest are
                    // left-aligned.
                    if (headerrow == r || Maths.IsInteger(values[c])) table.Cells[r, c].Alignment = CellAlignment.MiddleCenter;
                    else if (Maths.IsDouble(values[c])) table.Cells[r, c].Alignment = CellAlignment.MiddleRight;
                    else table.Cells[r, c].Alignment = CellAlignment.MiddleLeft;
                }
            }
            for (int i = 0; i < cols; i++)
            {
                // The width is ceil(1.5 × length) text heights, with a floor of 10 heights. At
                // height 2.5, length 12 gives 18 × 2.5 = 45, while length 4 gives max(25, 15) =
                // 25.
                table.Columns[i].Width = Math.Max(10 * height, Math.Ceiling(wd[i] * 1.5) * height);
            }
            // The title sits alone in cell (0,0), so only that cell is re-centered; no cells are
            // merged.
            if (title != "") table.Cells[0, 0].Alignment = CellAlignment.MiddleCenter;
            // GenerateLayout runs after all sizes and texts are set, so the returned table's
            // geometry reflects them.
            table.GenerateLayout();
            return table;
        }

        /// <summary>
        /// Draws a table as loose entities: one DBText per non-empty cell, a Line across the top of
        /// each row plus a bottom border, a vertical Line at each column's left edge plus a right
        /// border, and an optional title text above the grid. Text height, layer name and style
        /// come from the keypath settings. The layer is made in dtb, and the returned collection is
        /// not appended to any block.
        /// </summary>
        public static DBObjectCollection CreateTable(Point3d pt, string contents, string header, string title, string keypath,bool stt = true, Database? dtb = null)
        {

            var _Document = Application.DocumentManager.MdiActiveDocument;
            Editor _Editor = _Document.Editor;

            // With no database given, the working database receives the layer and is searched for
            // the text style.
            if (dtb == null) dtb = HostApplicationServices.WorkingDatabase;
            double height = Regs.Get(keypath, "TextHeight", 1.0, RegTFType.YesNo);
            string Layer = Regs.Get(keypath, "TextLayer", "0", RegTFType.YesNo);
            // The layer id returned by AddLayer is assigned to every line and text created below.
            ObjectId layerid = dtb.AddLayer(Layer,true,0,"CONTINUOUS");
            string Style = Regs.Get(keypath, "TextStyle", "Standard", RegTFType.YesNo);
            // When Search yields ObjectId.Null, the texts keep their default style, because the
            // assignments below are skipped.
            ObjectId styleid = Tbls.Search(dtb, Style, Tbls.TBType.TextStyle);

            DBObjectCollection ret = new DBObjectCollection();
            

            // Unlike CreateRealTable, the title is not a row here; it is drawn separately above
            // row 0.
            string[] rows2 = (((header!=""?(header+"\n"):"")+ contents)).Split('\n');
            string[] titles = header != "" ? header.Split('\t') : rows2[0].Split('\t');
            int rows = rows2.Length;
            // One extra column is always reserved for the serial number. When stt is false, that
            // last column stays empty unless a row has more values than the header.
            int cols = titles.Length + 1;
            DBText[,] items = new DBText[rows, cols];
            
            // space holds each column's width, starting at height2 (2.5 text heights). rowspace
            // holds each row's height of height1 (2 text heights).
            DoubleCollection space = new DoubleCollection();
            DoubleCollection wd = new DoubleCollection();
            double height1 = 2 * height;
            double height2 = 2.5 * height;
            for (int i = 0; i < cols ; i++) space.Add(height2);
            DoubleCollection rowspace = new DoubleCollection();
            DoubleCollection rowspace2 = new DoubleCollection();
            for (int r = 0; r < rows; r++)
            {
                rowspace.Add(height1);
            }
            for (int r = 0; r < rows; r++)
            {
                rowspace2.Add(height1);
            }
            // After the running totals and the leading 0 are added, rowspace2[r] is the distance
            // from pt down to the top of row r, and rowspace2[rows] is the full height. With
            // height 1 and three rows it reads 0, 2, 4, 6.
            for (int r = 1; r < rows; r++)
            {
                rowspace2[r] = rowspace2[r] + rowspace2[r - 1];
            }
            rowspace2.Insert(0, 0.0);
            for (int r = 0; r < rows; r++)
            {
                // Row 0 is prefixed with "STT" and each later row with its index as two digits, so
                // data rows under a header are numbered from 01. Without a header, the first
                // content line is the one prefixed with STT.
                if(stt) rows2[r] = (r == 0 ? "STT" + "\t" : r.ToString("00") + "\t") + rows2[r];
                string[] values = rows2[r].Split('\t');
                for (int c = 0; c < cols ; c++)
                {
                    // An empty value gets no text and leaves items[r,c] null, and every later step
                    // skips such cells.
                    if (c < values.Length && values[c]!="")
                    {
                        DBText txt = new DBText();
                        if (styleid != ObjectId.Null) txt.TextStyleId = styleid;
                        txt.LayerId = layerid;
                        // Colour index 256 is ByLayer, so the text takes the layer's colour.
                        txt.ColorIndex = 256;
                        // Each cell value is given to a Field as its code and evaluated before
                        // being bound to the text.
                        Field field = new Field(values[c]);
                        field.Evaluate();
                        txt.SetField(field);
                        txt.Height = height;
                        // The width is measured only after the field and the height are set,
                        // because the column sizing depends on it.
                        double ww = txt.ExtendWidth();
                        txt.Position = pt;
                        // Columns grow in whole steps of height2 to at least 1.3 times their
                        // widest text. With height 1, a text 6 wide needs 7.8, so the column
                        // becomes ceil(3.12) × 2.5 = 10.
                        if (space[c] < ww * 1.3) space[c] = Math.Ceiling(1.3*ww/height2)*height2;
                        items[r,c] = txt;
                    }
                }
            }
            for (int i = 0; i < cols; i++)
            {
                // wd turns into running widths with a leading 0, so wd[c] is column c's left
                // offset and wd[cols] the total width. Widths 2.5, 10, 5 give 0, 2.5, 12.5, 17.5.
                wd.Add(space[i]);
            }
            for (int i = 1; i < cols; i++)
            {
                wd[i] += wd[i-1];
            }
            wd.Insert(0, 0.0);
            for (int r = 0; r < rows; r++)
            {
                // Each pass draws the top border of row r across the full width.
                Line ln =new Line(new Point3d(pt.X, pt.Y -rowspace2[r],0.0),new Point3d(pt.X+wd[cols],pt.Y - rowspace2[r],0.0));
                ln.LayerId = layerid;
                ln.ColorIndex = 256;
                ret.Add(ln);
                if(r == 0)
                {
                    // The title is drawn on the first pass only, centered over the grid and raised
                    // by its own height above pt.
                    if (title != "")
                    {
                        DBText txt2 = new DBText();
                        txt2.Height = height;
                        txt2.TextString = title;
                        if (styleid != ObjectId.Null) txt2.TextStyleId = styleid;
                        txt2.LayerId = layerid;
                        txt2.ColorIndex = 256;
                        double ww = txt2.ExtendWidth();
                        double hh2 = txt2.ExtendHeight();
                        // pt2 is the title's center and pt4 an estimated lower-left from its
                        // measured size. Position gets pt4, while AlignmentPoint pt2 fixes the
                        // middle-centered placement.
                        Point3d pt2 = new Point3d(pt.X + 0.5*wd[cols], pt.Y + hh2, 0);
                        Point3d pt4 = new Point3d(pt2.X-0.5*ww,pt2.Y-0.5*hh2,0);
                        txt2.Position = pt2;
                        txt2.VerticalMode = TextVerticalMode.TextVerticalMid;
                        txt2.HorizontalMode = TextHorizontalMode.TextCenter;
                        txt2.Position = pt4;
                        txt2.AlignmentPoint = pt2;
                        ret.Add(txt2);
                    }
                    // The right and bottom borders use wd[cols] and rowspace2[rows], so each spans
                    // the whole table and is drawn once.
                    ln = new Line(new Point3d(pt.X+wd[cols], pt.Y, 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[rows], 0.0));
                    ln.LayerId = layerid;
                    ln.ColorIndex = 256;
                    ret.Add(ln);
                    ln = new Line(new Point3d(pt.X, pt.Y - rowspace2[rows], 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[rows], 0.0));
                    ln.LayerId = layerid;
                    ln.ColorIndex = 256;
                    ret.Add(ln);
                }
                for (int c = 0; c < cols; c++)
                {
                    if(items[r,c] != null)
                    {
                        DBText txt = items[r, c];
                        double hh = txt.ExtendHeight();
                        double ww = txt.ExtendWidth();
                        Point3d pt3 = new Point3d(pt.X, pt.Y, 0);
                        Point3d pt4 = new Point3d(pt.X, pt.Y, 0);
                        txt.VerticalMode = TextVerticalMode.TextVerticalMid;
                        double wsize = 0.0;
                        // A cell is centered when it is in the header row, or in column 0 while
                        // stt is set or row 0's first text reads STT or ORDER in any case. A null
                        // row-0 cell fails those text checks. Other cells are right-aligned if
                        // double.TryParse accepts them and left-aligned otherwise.
                        if ((r == 0 && header != "") || (c==0 && (stt || items[0, c]?.TextString.ToUpper()=="STT" || items[0, c]?.TextString.ToUpper() == "ORDER")))
                        {
                            // 標題
                            txt.HorizontalMode = TextHorizontalMode.TextCenter;
                            // In all three branches the alignment point sits at the row's vertical
                            // middle, half a row height below the row top. Centered cells sit at
                            // the column's middle.
                            pt4 = new Point3d(pt.X + wd[c] + 0.5 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X - 0.5 * ww, pt4.Y - 0.5 * hh, 0);
                        }
                        else if (double.TryParse(txt.TextString, out wsize))
                        {
                            // 數字
                            txt.HorizontalMode = TextHorizontalMode.TextRight;
                            // Numbers end at 90% of the column width, and pt3 steps back by the
                            // measured width to give a matching Position.
                            pt4 = new Point3d(pt.X + wd[c] + 0.9 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X - ww, pt4.Y - 0.5 * hh, 0);
                        }
                        else
                        {
                            // 文字
                            txt.HorizontalMode = TextHorizontalMode.TextLeft;
                            // Left-aligned text starts 10% into the column.
                            pt4 = new Point3d(pt.X + wd[c] + 0.1 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X, pt4.Y - 0.5 * hh, 0);
                        }

                        txt.Position = pt3;
                        txt.AlignmentPoint = pt4;
                        // Column left borders are drawn only from row 0, so a column whose row-0
                        // cell is empty gets no left line.
                        if (r == 0)
                        {
                            ln = new Line(new Point3d(pt.X + wd[c], pt.Y, 0.0), new Point3d(pt.X + wd[c], pt.Y - rowspace2[rows], 0.0));
                            ln.LayerId = layerid;
                            ln.ColorIndex = 256;
                            ret.Add(ln);
                        }
                        ret.Add(items[r,c]);
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Builds the same hand-drawn layout as the other CreateTable, with these differences. The
        /// text size is a parameter, texts take the current style and layer, lines get no layer or
        /// colour, and no title is drawn. Rows can also be sorted, and the final cell texts are
        /// handed back through retcontents.
        /// </summary>
        public static DBObjectCollection CreateTable(Point3d pt, string contents, ref string retcontents, string header, int sort = 1, double textsize =1.0, bool stt = true)
        {
            string retcontent0 = "";

            var _Document = Application.DocumentManager.MdiActiveDocument;
            Editor _Editor = _Document.Editor;
            DBObjectCollection ret = new DBObjectCollection();


            string[] rows2 = (((header != "" ? (header + "\n") : "") + contents)).Split('\n');
            string[] titles = header != "" ? header.Split('\t') : rows2[0].Split('\t');
            int rows = rows2.Length;
            int cols = titles.Length + 1;
            DBText[,] items = new DBText[rows, cols];

            DoubleCollection space = new DoubleCollection();
            DoubleCollection wd = new DoubleCollection();
            double height1 = 2 * textsize;
            double height2 = 2.5 * textsize;
            for (int i = 0; i < cols ; i++) space.Add(height2);
            DoubleCollection rowspace = new DoubleCollection();
            DoubleCollection rowspace2 = new DoubleCollection();
            for (int r = 0; r < rows; r++)
            {
                rowspace.Add(height1);
            }
            for (int r = 0; r < rows; r++)
            {
                rowspace2.Add(height1);
            }
            for (int r = 1; r < rows; r++)
            {
                rowspace2[r] = rowspace2[r] + rowspace2[r - 1];
            }
            rowspace2.Insert(0, 0.0);
            for (int r = 0; r < rows; r++)
            {
                if (stt) rows2[r] = (r == 0 ? "STT" + "\t" : r.ToString("00") + "\t") + rows2[r];
                string[] values = rows2[r].Split('\t');
                for (int c = 0; c < cols ; c++)
                {
                    if (c < values.Length && values[c]!="")
                    {
                        DBText txt = new DBText();
                        // The current text style and layer are looked up through Tbls for each new
                        // text.
                        txt.TextStyleId = Tbls.CurrentTextStyleId();
                        txt.LayerId = Tbls.CurrentLayerId();
                        Field field = new Field(values[c]);
                        field.Evaluate();
                        txt.SetField(field);
                        txt.Height = textsize;
                        double ww = txt.ExtendWidth();
                        txt.Position = pt;
                        if (space[c] < ww * 1.3) space[c] = Math.Ceiling(1.3*ww/height2)*height2;
                        items[r,c] = txt;
                    }
                }
            }
            for (int i = 0; i < cols; i++)
            {
                wd.Add(space[i]);
            }
            for (int i = 1; i < cols; i++)
            {
                wd[i] += wd[i-1];
            }
            wd.Insert(0, 0.0);
            // Sorting runs only when sort is between 1 and cols - 1; any other value leaves rows
            // in input order. With stt set, column 1 is the first data column.
            if (sort > 0 && sort < cols)
            {
                // This exchange sort compares row r with each later row on column sort, and swaps
                // them when r's text compares greater or equal under string.Compare. Rows from 1
                // on end up ascending, and row 0 stays in place.
                for (int r = 1; r < rows - 1; r++) // 排序第1 行之後
                {
                    // Rows with no text in the sort column are skipped on both sides of the
                    // comparison, so they keep their position.
                    if (items[r, sort] == null) continue;
                    for (int rr = r + 1; rr < rows; rr++) // 排序第1 行之後
                    {
                        if (items[rr, sort] == null) continue;
                        if (string.Compare(items[r, sort].TextString, items[rr, sort].TextString) >= 0)
                        {
                            // Only columns 1 onward are swapped, so column 0 keeps its serial
                            // numbers in order: rows "01 b" and "02 a" become "01 a" and "02 b".
                            for (int cc = 1; cc < cols; cc++) // 排序第1 行之後
                            {
                                DBText swap0 = items[r, cc];
                                items[r, cc] = items[rr, cc];
                                items[rr, cc] = swap0;
                            }
                        }
                    }
                }

            }
            for (int r = 0; r < rows; r++)
            {
                // retcontent1 collects this row's texts in their sorted order, tab-joined. Empty
                // cells add nothing, so later values shift left in the returned text.
                string retcontent1 = "";
                Line ln = new Line(new Point3d(pt.X, pt.Y - rowspace2[r], 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[r], 0.0));
                ret.Add(ln);
                if (r == 0)
                {
                    ln = new Line(new Point3d(pt.X + wd[cols], pt.Y, 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[rows], 0.0));
                    ret.Add(ln);
                    ln = new Line(new Point3d(pt.X, pt.Y - rowspace2[rows], 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[rows], 0.0));
                    ret.Add(ln);
                }
                for (int c = 0; c < cols; c++)
                {
                    if(items[r,c] != null)
                    {
                        DBText txt = items[r, c];
                        double hh = txt.ExtendHeight();
                        double ww = txt.ExtendWidth();
                        Point3d pt3 = new Point3d(pt.X, pt.Y, 0);
                        Point3d pt4 = new Point3d(pt.X, pt.Y, 0);
                        txt.VerticalMode = TextVerticalMode.TextVerticalMid;
                        double wsize = 0.0;
                        if ((r == 0 && header != "") || (c == 0 && (stt || items[0, c]?.TextString.ToUpper() == "STT" || items[0, c]?.TextString.ToUpper() == "ORDER")))
                        {
                            // 標題
                            txt.HorizontalMode = TextHorizontalMode.TextCenter;
                            pt4 = new Point3d(pt.X + wd[c] + 0.5 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X - 0.5 * ww, pt4.Y - 0.5 * hh, 0);
                        }
                        else if (double.TryParse(txt.TextString, out wsize))
                        {
                            // 數字
                            txt.HorizontalMode = TextHorizontalMode.TextRight;
                            pt4 = new Point3d(pt.X + wd[c] + 0.9 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X - ww, pt4.Y - 0.5 * hh, 0);
                        }
                        else
                        {
                            // 文字
                            txt.HorizontalMode = TextHorizontalMode.TextLeft;
                            pt4 = new Point3d(pt.X + wd[c] + 0.1 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X, pt4.Y - 0.5 * hh, 0);
                        }

                        txt.Position = pt3;
                        txt.AlignmentPoint = pt4;
                        if (r == 0)
                        {
                            ln = new Line(new Point3d(pt.X + wd[c], pt.Y, 0.0), new Point3d(pt.X + wd[c], pt.Y - rowspace2[rows], 0.0));
                            ret.Add(ln);
                        }
                        ret.Add(items[r,c]);
                        retcontent1 += (retcontent1 == "" ? "" : "\t") + txt.TextString;
                    }
                }
                // Rows are joined with newlines, header and serial column included, and the result
                // replaces whatever retcontents held.
                retcontent0 += (retcontent0 == "" ? "" : "\n") + retcontent1;
            }
            retcontents = retcontent0;
            return ret;
        }

        /// <summary>
        /// Draws the same grid into the current space of the working database through tr. Each text
        /// is appended as soon as it is created, and the lines are appended at the end. The caller
        /// must supply an active transaction and commit it. The returned collection holds only the
        /// lines, because texts are never added to ret.
        /// </summary>
        public static DBObjectCollection CreateFieldsTable(Transaction tr, Point3d pt, string contents, string header, double textsize = 1.0)
        {

            var _Document = Application.DocumentManager.MdiActiveDocument;
            Editor _Editor = _Document.Editor;
            // The current space is opened for write because both texts and lines are appended to
            // it.
            BlockTableRecord btr = tr.GetObject(HostApplicationServices.WorkingDatabase.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
            DBObjectCollection ret = new DBObjectCollection();


            // header always comes first here, so an empty header gives an empty row 0, and the
            // column count then comes from rows2[1].
            string[] rows2 = ((header + "\n") + contents).Split('\n');
            string[] titles = header != "" ? header.Split('\t') : rows2[1].Split('\t');
            int rows = rows2.Length;
            int cols = titles.Length + 1;
            DBText[,] items = new DBText[rows, cols];

            DoubleCollection space = new DoubleCollection();
            DoubleCollection wd = new DoubleCollection();
            double height1 = 2 * textsize;
            double height2 = 2.5 * textsize;
            for (int i = 0; i < cols ; i++) space.Add(height2);
            DoubleCollection rowspace = new DoubleCollection();
            DoubleCollection rowspace2 = new DoubleCollection();
            for (int r = 0; r < rows; r++)
            {
                rowspace.Add(height1);
            }
            for (int r = 0; r < rows; r++)
            {
                rowspace2.Add(height1);
            }
            for (int r = 1; r < rows; r++)
            {
                rowspace2[r] = rowspace2[r] + rowspace2[r - 1];
            }
            rowspace2.Insert(0, 0.0);
            for (int r = 0; r < rows; r++)
            {
                // The serial prefix is unconditional here: row 0 gets STT and later rows their
                // two-digit index. With an empty header, row 0 holds only the STT cell.
                rows2[r] = (r == 0 ? "STT" : r.ToString("00")) + "\t" + rows2[r];
                string[] values = rows2[r].Split('\t');
                for (int c = 0; c < cols ; c++)
                {
                    if (c < values.Length && values[c]!="")
                    {
                        DBText txt = new DBText();
                        // The text is added to the database before its field is set, and the field
                        // is then registered with the transaction as well.
                        btr.AppendEntity(txt);
                        tr.AddNewlyCreatedDBObject(txt, true);
                        Field field = new Field(values[c]);
                        field.Evaluate();
                        txt.SetField(field);
                        tr.AddNewlyCreatedDBObject(field, true);
                        txt.Height = textsize;
                        double ww = txt.ExtendWidth();
                        txt.Position = pt;
                        if (space[c] < ww * 1.3) space[c] = Math.Ceiling(1.3*ww/height2)*height2;
                        items[r,c] = txt;
                    }
                }
            }
            for (int i = 0; i < cols; i++)
            {
                wd.Add(space[i]);
            }
            for (int i = 1; i < cols; i++)
            {
                wd[i] += wd[i-1];
            }
            wd.Insert(0, 0.0);
            for (int r = 0; r < rows; r++)
            {
                Line ln = new Line(new Point3d(pt.X, pt.Y - rowspace2[r], 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[r], 0.0));
                ret.Add(ln);
                if (r == 0)
                {
                    ln = new Line(new Point3d(pt.X + wd[cols], pt.Y, 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[rows], 0.0));
                    ret.Add(ln);
                    ln = new Line(new Point3d(pt.X, pt.Y - rowspace2[rows], 0.0), new Point3d(pt.X + wd[cols], pt.Y - rowspace2[rows], 0.0));
                    ret.Add(ln);
                }
                for (int c = 0; c < cols; c++)
                {
                    if(items[r,c] != null)
                    {
                        DBText txt = items[r, c];
                        double hh = txt.ExtendHeight();
                        double ww = txt.ExtendWidth();
                        Point3d pt3 = new Point3d(pt.X, pt.Y, 0);
                        Point3d pt4 = new Point3d(pt.X, pt.Y, 0);
                        txt.VerticalMode = TextVerticalMode.TextVerticalMid;
                        double wsize = 0.0;
                        // Row 0 and column 0 are always centered here, without the header and STT
                        // checks the other builders make.
                        if (r == 0 || c == 0)
                        {
                            // 標題
                            txt.HorizontalMode = TextHorizontalMode.TextCenter;
                            pt4 = new Point3d(pt.X + wd[c] + 0.5 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X - 0.5 * ww, pt4.Y - 0.5 * hh, 0);
                        }
                        else if (double.TryParse(txt.TextString, out wsize))
                        {
                            // 數字
                            txt.HorizontalMode = TextHorizontalMode.TextRight;
                            pt4 = new Point3d(pt.X + wd[c] + 0.9 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X - ww, pt4.Y - 0.5 * hh, 0);
                        }
                        else
                        {
                            // 文字
                            txt.HorizontalMode = TextHorizontalMode.TextLeft;
                            pt4 = new Point3d(pt.X + wd[c] + 0.1 * space[c], pt.Y - rowspace2[r] - 0.5 * rowspace[r], 0);
                            pt3 = new Point3d(pt4.X, pt4.Y - 0.5 * hh, 0);
                        }

                        txt.Position = pt3;
                        txt.AlignmentPoint = pt4;
                        if (r == 0)
                        {
                            ln = new Line(new Point3d(pt.X + wd[c], pt.Y, 0.0), new Point3d(pt.X + wd[c], pt.Y - rowspace2[rows], 0.0));
                            ret.Add(ln);
                        }
                    }
                }
            }
            
            // At this point ret holds only lines. Each is appended to the current space and
            // registered with tr, so the returned lines are already in the database.
            foreach (DBObject item in ret)
            {
                btr.AppendEntity(item as Entity);
                tr.AddNewlyCreatedDBObject(item, true);
            }
            return ret;
        }
    }
}
