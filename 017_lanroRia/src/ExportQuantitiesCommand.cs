/*
 * Reads the elements the user picks in the Revit model and computes quantities from their
 * dimensions: formwork and concrete for columns, beams and floors, plaster and masonry for walls,
 * and areas for doors and windows. It writes them as an XML-serialized DataTable to a file the
 * user chooses. Execute runs the whole flow: a consent dialog, the pick, sorting elements into
 * kinds, adding doors, windows and openings hosted in the picked walls, then one section per work
 * item. Each section groups elements by level name and then by rounded dimensions, and emits a
 * numbered summary row followed by level heading rows and per-group formula rows. The private
 * helpers turn Revit bounding boxes, parameters and solids, which are in feet, into metres, square
 * metres and level names.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using System.Data;
using System.Linq;
using System.Text.Json;

namespace lanroRia
{
    /// <summary>
    /// Manual mode leaves transactions to the command; none is opened, because the command only
    /// reads the model and writes an external file.
    /// </summary>
    [Transaction(TransactionMode.Manual)]
    public class ExportQuantitiesCommand : IExternalCommand
    {
        /// <summary>
        /// Format for dimensions in text and in the length/width/height columns: up to three
        /// decimals with trailing zeros dropped, e.g. 0.300 prints as 0.3; no culture is passed, so
        /// the current culture picks the decimal separator.
        /// </summary>
        const string lenprec = "0.###";
        /// <summary>
        /// Format for quantities: up to four decimals, e.g. 12.06240 prints as 12.0624.
        /// </summary>
        const string klprec = "0.####";
        /// <summary>
        /// Returns Cancelled when the user declines the dialog, picks nothing or dismisses the save
        /// dialog. Returns Failed when an exception escapes the body, after showing its message and
        /// stack trace. Returns Succeeded once the file is written.
        /// </summary>
        public Autodesk.Revit.UI.Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            var uiDoc = commandData.Application.ActiveUIDocument;
            var doc = uiDoc.Document;

            // The catch at the end turns any exception from the whole flow into an error dialog
            // and a Failed result.
            try
            {
                // ── Cửa sổ thông báo Beta ────────────────────────────────────
                var betaDlg = new TaskDialog("sxCAD - Thử nghiệm");
                betaDlg.MainInstruction = "Tính năng sxCAD đang thử nghiệm";
                betaDlg.MainContent     = "Các kết quả chưa chính xác, vui lòng không sử dụng kết quả này.";
                betaDlg.CommonButtons   = TaskDialogCommonButtons.None;
                betaDlg.AddCommandLink(TaskDialogCommandLinkId.CommandLink1, "Đồng ý thử");
                betaDlg.AddCommandLink(TaskDialogCommandLinkId.CommandLink2, "Không đồng ý");
                var betaResult = betaDlg.Show();
                // Only the first command link continues; the second link or closing the dialog
                // ends the command before anything is picked.
                if (betaResult != TaskDialogResult.CommandLink1)
                {
                    return Autodesk.Revit.UI.Result.Cancelled;
                }

                // CHỈ CHỌN: Column + Structural Framing + Floor + Wall + Door + Window
                var filter = new ConcreteSelectionFilter();
                // The filter object limits which elements the picker accepts. Kinds are checked
                // again below, so a picked element that matches none of the tests adds nothing.
                var refs = uiDoc.Selection.PickObjects(ObjectType.Element, filter,
                    "Kéo chuột vét toàn bộ Cột, Dầm, Sàn, Tường để bóc khối lượng...");
                
                if (refs.Count == 0) return Autodesk.Revit.UI.Result.Cancelled;
                
                var sels = new List<Element>();
                foreach (Reference r in refs) sels.Add(doc.GetElement(r));

                // Every cell is a string, so numbers are stored already formatted by Fmt and
                // FmtKL. The twelve columns are item number, code, description, unit, quantity,
                // unit price and amount, then the group name, count, length, width and height used
                // by detail rows.
                var dt = new DataTable("KhoiLuong");
                string[] _cols = { "STT","MaHieu","NoiDung","DonVi","Cong","DonGia","ThanhTien","TenCK","SoLuong","Dai","Rong","Cao" };
                foreach (var c in _cols) dt.Columns.Add(c, typeof(string));
                // The header labels go in as the first data row, so the written file carries them
                // as a row as well as the column names.
                dt.Rows.Add("STT","Mã hiệu","Nội dung công việc","Đơn vị","Khối lượng","Đơn giá","Thành tiền","Tên","Số lượng","Dài","Rộng","Cao");
                
                // Incremented only when a section writes its summary row, so item numbers stay
                // consecutive whatever sections are skipped.
                int sttCounter = 1;

                // Phân loại từng loại cấu kiện
                var columns  = sels.Where(e => IsColumn(e)).ToList();
                // The tests are independent, so an element matching two of them lands in both
                // lists; doors and windows are matched by built-in category id, the rest by
                // category name.
                var beams    = sels.Where(e => IsFraming(e)).ToList();
                var floors   = sels.Where(e => IsFloor(e)).ToList();
                var walls    = sels.Where(e => IsWall(e)).ToList();
                var doors    = sels.Where(e => IsDoor(e)).ToList();
                var windows  = sels.Where(e => IsWindow(e)).ToList();

                // Doors, windows and openings hosted in each picked wall are added even if the
                // user did not pick them. FindInserts is asked for rectangular openings, embedded
                // walls and shared embedded inserts, but not shadows. The cast gives null for
                // elements that are not Wall objects, which skips them.
                foreach (var w in walls)
                {
                    var inserts = (w as Wall)?.FindInserts(true, false, true, true);
                    if (inserts != null)
                    {
                        foreach (var insId in inserts)
                        {
                            var insert = doc.GetElement(insId);
                            if (insert == null) continue;
                            // Door and window categories are tested first. Any other insert whose
                            // category name contains "Opening" is filed with the doors, and
                            // inserts of other categories are dropped. The Id checks stop an
                            // insert that was also picked from being counted twice.
                            if (IsDoor(insert) && !doors.Any(d => d.Id == insert.Id)) doors.Add(insert);
                            else if (IsWindow(insert) && !windows.Any(w => w.Id == insert.Id)) windows.Add(insert);
                            else if (insert.Category != null && insert.Category.Name.Contains("Opening") && !doors.Any(d => d.Id == insert.Id)) doors.Add(insert);
                        }
                    }
                }

                // Cột toàn project để trừ giao dầm
                var allCols = new FilteredElementCollector(doc)
                    .OfCategory(BuiltInCategory.OST_StructuralColumns)
                    .WhereElementIsNotElementType().ToList();

                // Chiều dày sàn theo tầng (từ sàn chứ KHÔNG phải tường): the beams of a level take
                // the thickest floor of that level, in metres, and 0 where the level has none.
                var slabByLv = new FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Floors).WhereElementIsNotElementType()
                    .GroupBy(f => GetLevelName(doc, f)).ToDictionary(g => g.Key, g => g.Max(f => GetSlabThicknessM(f)));
                // Looks up a level's slab thickness by level name; a level with no floor gives 0,
                // which leaves beam depths unreduced.
                Func<string, double> slabAt = lv => slabByLv.TryGetValue(lv, out double t) ? t : 0;

                // ═══════════════════════════════════════════════════
                // VÁN KHUÔN CỘT = CHU VI × CHIỀU CAO
                // ═══════════════════════════════════════════════════
                var colData = columns.Select(col =>
                {
                    double b, h, hc;
                    // Column width, depth and height in metres; GetColumnDimM holds the parameter
                    // and bounding-box fallbacks.
                    GetColumnDimM(col, out b, out h, out hc);
                    return new { B=b, H=h, Cao=hc, Lv=GetLevelName(doc, col) };
                }).ToList();
                // A deferred query: both column sections enumerate it and each pass regroups the
                // same list. Levels are ordered by name as strings, so "Level 10" sorts before
                // "Level 2".
                var colByLv = colData.GroupBy(x => x.Lv).OrderBy(g => g.Key);

                if (colData.Any())
                {
                    double totalCol = 0;
                    var vkList = new List<string[]>();
                    foreach (var g in colByLv)
                    {
                        vkList.Add(R("", "", g.Key + ":"));
                        // Columns on one level merge into one line when width and depth agree to 3
                        // decimals and height to 2; the group size becomes the count.
                        var grp = g.GroupBy(x => new { B = R3(x.B), H = R3(x.H), Cao = R2(x.Cao) });
                        foreach (var c in grp)
                        {
                            int sl = c.Count();
                            // Formwork is the side area, count × perimeter × height. Example: 3
                            // columns of 0.3 × 0.4 m, 3.2 m tall, give 3 × 2 × (0.3 + 0.4) × 3.2 =
                            // 13.44 m².
                            double kl = sl * 2 * (c.Key.B + c.Key.H) * c.Key.Cao;
                            totalCol += kl;
                            string tên = "C " + Fmt(c.Key.B) + "x" + Fmt(c.Key.H);
                            // Detail row: the formula text goes in the description column so the
                            // arithmetic can be checked, and the group name, count and dimensions
                            // go in the last five columns.
                            vkList.Add(new string[] { "", "", tên + ": " + sl + "*2*(" + Fmt(c.Key.B) + "+" + Fmt(c.Key.H) + ")*" + Fmt(c.Key.Cao) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), Fmt(c.Key.B), Fmt(c.Key.H), Fmt(c.Key.Cao) });
                        }
                    }
                    // The summary row is added before its detail rows but only after the loop,
                    // since the total is known only then. The code and unit price are fixed
                    // strings per work item.
                    dt.Rows.Add(sttCounter++.ToString(),"AF.81132","Ván khuôn cột","m2",FmtKL(totalCol),"210723","","","","","","");
                    foreach(var s in vkList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // BÊ TÔNG CỘT = L × B × H × SL
                // ═══════════════════════════════════════════════════
                if (colData.Any())
                {
                    double totalBt = 0;
                    var btList = new List<string[]>();
                    foreach (var g in colByLv)
                    {
                        btList.Add(R("", "", g.Key + ":"));
                        var grp = g.GroupBy(x => new { B = R3(x.B), H = R3(x.H), Cao = R2(x.Cao) });
                        foreach (var c in grp)
                        {
                            int sl = c.Count();
                            // Volume = count × width × depth × height; the same 3 columns give 3 ×
                            // 0.3 × 0.4 × 3.2 = 1.152 m³.
                            double kl = sl * c.Key.B * c.Key.H * c.Key.Cao;
                            totalBt += kl;
                            string tên = "C " + Fmt(c.Key.B) + "x" + Fmt(c.Key.H);
                            btList.Add(new string[] { "", "", tên + ": " + sl + "*" + Fmt(c.Key.B) + "*" + Fmt(c.Key.H) + "*" + Fmt(c.Key.Cao) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), Fmt(c.Key.B), Fmt(c.Key.H), Fmt(c.Key.Cao) });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"AF.12213","Bê tông cột","m3",FmtKL(totalBt),"3186317","","","","","","");
                    foreach(var s in btList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // VÁN KHUÔN DẦM = ROUND(2H+B) × L
                // ═══════════════════════════════════════════════════
                var bmData = beams.Select(beam =>
                {
                    double b, h, lm;
                    GetBeamDimM(beam, out b, out h, out lm);
                    // Trừ giao cột: D = round(L - Σ(overlap), 3)
                    double D = lm;
                    // The beam's largest solid, used to find which columns it passes through.
                    var bSol = GetSolid(beam);
                    double overlap = 0;
                    // Every structural column in the project is tested, not only picked ones, so a
                    // beam is also trimmed at columns left out of the selection. Each beam-column
                    // pair runs a Boolean intersection, so the work grows with beams × columns.
                    foreach (var col in allCols)
                    {
                        var cSol = GetSolid(col);
                        if (bSol != null && cSol != null)
                        {
                            try
                            {
                                var simp = BooleanOperationsUtils.ExecuteBooleanOperation(bSol, cSol, BooleanOperationsType.Intersect);
                                // An intersection above 0.0001 cubic feet counts as a crossing.
                                // Smaller or empty results are ignored, and a failing Boolean
                                // operation is caught so that column is skipped.
                                if (simp != null && simp.Volume > 0.0001)
                                {
                                    double cb, ch, chieuCao;
                                    GetColumnDimM(col, out cb, out ch, out chieuCao);
                                    // Each crossing column removes its smaller plan dimension from
                                    // the beam length, whatever length the beam actually runs
                                    // inside it.
                                    overlap += Math.Min(cb, ch); // Trừ rộng cột
                                }
                            }
                            catch { }
                        }
                    }
                    // Example: a 6.0 m beam through two 0.3 × 0.4 m columns gives 6.0 − (0.3 +
                    // 0.3) = 5.4 m; the result is clamped at 0 if the crossings add up to more
                    // than the length.
                    D = Math.Max(0, Math.Round(lm - overlap, 3));
                    double slabThickM = slabAt(GetLevelName(doc, beam));
                    // VKB = round(max(H - slab, H>slab ? H-slab : H), 3)
                    double tenH = Math.Round(Math.Max(h - slabThickM, (h > slabThickM) ? h - slabThickM : h), 3);
                    return new { B=b, H=h, Dai=D, TenH=tenH, Lv=GetLevelName(doc, beam) };
                }).ToList();
                // As with columns, a deferred grouping reused by both beam sections.
                var bmByLv = bmData.GroupBy(x => x.Lv).OrderBy(g => g.Key);

                if (bmData.Any())
                {
                    double totalVkBm = 0;
                    var vkList = new List<string[]>();
                    foreach (var g in bmByLv)
                    {
                        vkList.Add(R("", "", g.Key + ":"));
                        // Beams merge when width, depth and reduced depth match to 3 decimals and
                        // net length to 2.
                        var grp = g.GroupBy(x => new { B = R3(x.B), H = R3(x.H), Ltt = R2(x.Dai), HNet = R3(x.TenH) });
                        foreach (var b in grp)
                        {
                            int sl = b.Count();
                            string tên = "D " + Fmt(b.Key.B) + "x" + Fmt(b.Key.H);
                            vkList.Add(R("", "", tên + ":"));
                            // Two side faces: count × 2 × net length × reduced depth. One 0.2 ×
                            // 0.5 m beam with net length 5.4 and reduced depth 0.38 gives 2 × 5.4
                            // × 0.38 = 4.104 m².
                            double mat1 = sl * 2 * b.Key.Ltt * b.Key.HNet;
                            totalVkBm += mat1;
                            // The count column holds sl × 2, one per side face, and the width
                            // column is left empty.
                            vkList.Add(new string[] { "", "", sl + "*2*" + Fmt(b.Key.Ltt) + "*" + Fmt(b.Key.HNet) + " = " + FmtKL(mat1), "", "", "", "", tên, (sl * 2).ToString(), Fmt(b.Key.Ltt), "", Fmt(b.Key.HNet) });
                            // Bottom face: count × net length × width; the same beam adds 5.4 ×
                            // 0.2 = 1.08 m².
                            double mat2 = sl * b.Key.Ltt * b.Key.B;
                            totalVkBm += mat2;
                            vkList.Add(new string[] { "", "", sl + "*" + Fmt(b.Key.Ltt) + "*" + Fmt(b.Key.B) + " = " + FmtKL(mat2), "", "", "", "", tên, sl.ToString(), Fmt(b.Key.Ltt), Fmt(b.Key.B), "" });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"AF.81141","Ván khuôn dầm","m2",FmtKL(totalVkBm),"202604","","","","","","");
                    foreach(var s in vkList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // BÊ TÔNG DẦM = D × L × B × SL
                // ═══════════════════════════════════════════════════
                if (bmData.Any())
                {
                    double totalBtBm = 0;
                    var btList = new List<string[]>();
                    foreach (var g in bmByLv)
                    {
                        btList.Add(R("", "", g.Key + ":"));
                        // This key leaves out the full depth, so beams sharing width, net length
                        // and reduced depth merge here even when they form separate formwork lines
                        // above.
                        var grp = g.GroupBy(x => new { B = R3(x.B), Ltt = R2(x.Dai), HNet = R3(x.TenH) });
                        foreach (var b in grp)
                        {
                            int sl = b.Count();
                            // Volume uses the reduced depth, leaving the part within the slab out:
                            // 5.4 × 0.2 × 0.38 = 0.4104 m³ for the example beam.
                            double kl = sl * b.Key.Ltt * b.Key.B * b.Key.HNet;
                            totalBtBm += kl;
                            // The label adds the level's slab back to show a nominal size, e.g.
                            // 0.38 + 0.12 prints as D 0.2x0.5. For a beam not deeper than the
                            // slab, this sum is larger than its real depth.
                            string tên = "D " + Fmt(b.Key.B) + "x" + Fmt(b.Key.HNet + slabAt(g.Key));
                            btList.Add(new string[] { "", "", tên + ": " + sl + "*" + Fmt(b.Key.Ltt) + "*" + Fmt(b.Key.B) + "*" + Fmt(b.Key.HNet) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), Fmt(b.Key.Ltt), Fmt(b.Key.B), Fmt(b.Key.HNet) });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"AF.12313","Bê tông dầm","m3",FmtKL(totalBtBm),"2940415","","","","","","");
                    foreach(var s in btList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // VÁN KHUÔN SÀN = area = Volume_floor / t, dd = t (surface area)
                // ═══════════════════════════════════════════════════
                var flData = floors.Select(f =>
                {
                    // Area in m² comes from volume ÷ thickness, not from an area parameter;
                    // GetFloorAreaM2 does the conversion.
                    double a = Math.Round(GetFloorAreaM2(f), 3);
                    double tH = GetSlabThicknessM(f);
                    return new { Area = a, Thick = Math.Round(tH, 3), Lv = GetLevelName(doc, f) };
                }).ToList();
                var flByLv = flData.GroupBy(x => x.Lv).OrderBy(g => g.Key);

                if (flData.Any())
                {
                    double totalVkFl = 0;
                    var vkList = new List<string[]>();
                    foreach (var g in flByLv)
                    {
                        vkList.Add(R("", "", g.Key + ":"));
                        // Floors merge when area agrees to 2 decimals and thickness to 3; both
                        // floor sections use this key.
                        var grp = g.GroupBy(x => new { A = R2(x.Area), T = R3(x.Thick) });
                        foreach (var s in grp)
                        {
                            int sl = s.Count();
                            // Formwork counts one face, count × area; two slabs of 50.26 m² give
                            // 100.52 m².
                            double kl = sl * s.Key.A;
                            totalVkFl += kl;
                            string tên = "S d=" + Fmt(s.Key.T);
                            vkList.Add(new string[] { "", "", tên + ": " + sl + "*" + FmtKL(s.Key.A) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), FmtKL(s.Key.A), "", "" });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"AF.81151","Ván khuôn sàn","m2",FmtKL(totalVkFl),"186927","","","","","","");
                    foreach(var s in vkList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // BÊ TÔNG SÀN = S × dd × SL
                // ═══════════════════════════════════════════════════
                if (flData.Any())
                {
                    double totalBtFl = 0;
                    var btList = new List<string[]>();
                    foreach (var g in flByLv)
                    {
                        btList.Add(R("", "", g.Key + ":"));
                        var grp = g.GroupBy(x => new { A = R2(x.Area), T = R3(x.Thick) });
                        foreach (var s in grp)
                        {
                            int sl = s.Count();
                            // Volume = count × area × thickness, e.g. 2 × 50.26 × 0.12 = 12.0624
                            // m³.
                            double kl = sl * s.Key.A * s.Key.T;
                            totalBtFl += kl;
                            string tên = "S d=" + Fmt(s.Key.T);
                            btList.Add(new string[] { "", "", tên + ": " + sl + "*" + FmtKL(s.Key.A) + "*" + Fmt(s.Key.T) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), FmtKL(s.Key.A), "", Fmt(s.Key.T) });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"AF.12413","Bê tông sàn","m3",FmtKL(totalBtFl),"2562347","","","","","","");
                    foreach(var s in btList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // TRÁT TƯỜNG = 2 × L × H_tường (chiều cao thực)
                // ═══════════════════════════════════════════════════
                var wlData = walls.Select(wall =>
                {
                    var w = wall as Wall;
                    double l = 0, h = 0, d = 0;
                    if (w != null)
                    {
                        var curve = w.Location as LocationCurve;
                        // Length from the wall's location curve, converted from feet to metres by
                        // 0.3048.
                        if (curve != null) l = Math.Round(curve.Curve.Length * 0.3048, 3);
                        // Thickness from the wall's width, in metres.
                        d = Math.Round(w.Width * 0.3048, 3); // Dày tường thực
                    }
                    var bb = wall.get_BoundingBox(null);
                    // Height is the bounding box's vertical extent, in metres.
                    if (bb != null) h = Math.Round(Math.Abs(bb.Max.Z - bb.Min.Z) * 0.3048, 3);
                    
                    // Fallback chiều dài từ BoundingBox nếu Curve = 0
                    if (l == 0 && bb != null)
                    {
                        // Used only when the curve gave no length: the larger of the bounding
                        // box's X and Y extents becomes the length.
                        double dx = Math.Abs(bb.Max.X - bb.Min.X) * 0.3048;
                        double dy = Math.Abs(bb.Max.Y - bb.Min.Y) * 0.3048;
                        l = Math.Round(Math.Max(dx, dy), 3);
                    }
                    
                    // An element in the wall list that is not a Wall object keeps thickness 0 and
                    // gets length and height from the bounding box only.
                    return new { Dai=l, Cao=h, Day=d, Lv=GetLevelName(doc, wall) };
                }).ToList();
                var wlByLv = wlData.GroupBy(x => x.Lv).OrderBy(g => g.Key);

                if (wlData.Any())
                {
                    double totalTrat = 0;
                    var ttList = new List<string[]>();
                    foreach (var g in wlByLv)
                    {
                        ttList.Add(R("", "", g.Key + ":"));
                        // Walls merge when length and height agree to 2 decimals and thickness to
                        // 3; the masonry section uses the same key.
                        var grp = g.GroupBy(x => new { Dai = R2(x.Dai), Cao = R2(x.Cao), Day = R3(x.Day) });
                        foreach (var w in grp)
                        {
                            int sl = w.Count();
                            // Plaster on both faces: count × 2 × length × height, e.g. one 5.0 ×
                            // 3.0 m wall gives 30 m².
                            double kl = sl * 2 * w.Key.Dai * w.Key.Cao;
                            totalTrat += kl;
                            string tên = "T " + Fmt(w.Key.Dai) + "x" + Fmt(w.Key.Cao) + "x" + Fmt(w.Key.Day);
                            // The count column holds sl × 2, one per face, and the width column
                            // stays empty.
                            ttList.Add(new string[] { "", "", tên + ": " + sl + "*2.0*" + Fmt(w.Key.Dai) + "*" + Fmt(w.Key.Cao) + " = " + FmtKL(kl), "", "", "", "", tên, (sl * 2).ToString(), Fmt(w.Key.Dai), "", Fmt(w.Key.Cao) });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"AK.21133","Trát tường","m2",FmtKL(totalTrat),"188425","","","","","","");
                    foreach(var s in ttList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // XÂY TƯỜNG = L × H × Dày (thực tế)
                // ═══════════════════════════════════════════════════
                if (wlData.Any())
                {
                    double totalXay = 0;
                    var xayList = new List<string[]>();
                    foreach (var g in wlByLv)
                    {
                        xayList.Add(R("", "", g.Key + ":"));
                        var grp = g.GroupBy(x => new { Dai = R2(x.Dai), Cao = R2(x.Cao), Day = R3(x.Day) });
                        foreach (var w in grp)
                        {
                            int sl = w.Count();
                            // Masonry volume: count × length × height × thickness; the 5.0 × 3.0 m
                            // wall at 0.2 m gives 3.0 m³.
                            double kl = sl * w.Key.Dai * w.Key.Cao * w.Key.Day;
                            totalXay += kl;
                            string tên = $"T {Fmt(w.Key.Dai)}x{Fmt(w.Key.Cao)}x{Fmt(w.Key.Day)}";
                            // Unlike the plaster rows, thickness fills the width column here.
                            xayList.Add(new string[] { "", "", tên + ": " + sl + "*" + Fmt(w.Key.Dai) + "*" + Fmt(w.Key.Cao) + "*" + Fmt(w.Key.Day) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), Fmt(w.Key.Dai), Fmt(w.Key.Day), Fmt(w.Key.Cao) });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"AE.22213","Xây tường","m3",FmtKL(totalXay),"2127731","","","","","","");
                    foreach(var s in xayList) dt.Rows.Add(s);
                }

                // ═══════════════════════════════════════════════════
                // CỬA ĐI + CỬA SỔ — format mẫu: rng × cao → Lm2 = rng×cao
                // Group by Level, hiển thị từng loại cửa
                // ═══════════════════════════════════════════════════
                var teels = new List<Element>();
                // Picked and hosted doors and windows are pooled; each element is sorted again by
                // IsWindow below, so its place in this list does not matter.
                teels.AddRange(doors);
                teels.AddRange(windows);
                // Each tuple holds level name, width in metres and height in metres.
                var cdList = new List<Tuple<string, double, double>>();
                var cswList = new List<Tuple<string, double, double>>();

                foreach (var t in teels)
                {
                    double rongM = 0, caoM = 0;
                    // Width and height come from family parameters, with bounding-box fallbacks;
                    // GetDoorWindowDimM does the lookup.
                    GetDoorWindowDimM(t, out rongM, out caoM);
                    string lv = GetLevelName(doc, t);
                    
                    // Doors and windows are split by category: windows go to the window list and
                    // doors and openings to the door list.
                    if (IsWindow(t)) cswList.Add(Tuple.Create(lv, rongM, caoM));
                    else cdList.Add(Tuple.Create(lv, rongM, caoM));
                }

                // Cửa đi
                if (cdList.Count > 0)
                {
                    double totalCd = 0;
                    var cdLines = new List<string[]>();
                    // Grouped by level name, then by width and height rounded to 3 decimals; the
                    // window section below works the same way.
                    var cdByLv = cdList.GroupBy(x => x.Item1).OrderBy(g => g.Key);
                    foreach (var g in cdByLv)
                    {
                        cdLines.Add(R("", "", g.Key + ":"));
                        var grp = g.GroupBy(x => new { Rng = R3(x.Item2), Cao = R3(x.Item3) });
                        foreach (var d2 in grp)
                        {
                            int sl = d2.Count();
                            // Area = count × width × height, e.g. 2 doors of 0.9 × 2.2 m give 3.96
                            // m².
                            double kl = sl * d2.Key.Rng * d2.Key.Cao;
                            totalCd += kl;
                            string tên = "CĐ " + Fmt(d2.Key.Rng) + "x" + Fmt(d2.Key.Cao);
                            cdLines.Add(new string[] { "", "", tên + ": " + sl + "*" + Fmt(d2.Key.Rng) + "*" + Fmt(d2.Key.Cao) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), Fmt(d2.Key.Rng), "", Fmt(d2.Key.Cao) });
                        }
                    }
                    // The door and window summary rows carry the same unit price string.
                    dt.Rows.Add(sttCounter++.ToString(),"TTD","Cửa đi","m2",FmtKL(totalCd),"5123580","","","","","","");
                    foreach(var l in cdLines) dt.Rows.Add(l);
                }

                // Cửa sổ
                if (cswList.Count > 0)
                {
                    double totalCsw = 0;
                    var cswLines = new List<string[]>();
                    var cswByLv = cswList.GroupBy(x => x.Item1).OrderBy(g => g.Key);
                    foreach (var g in cswByLv)
                    {
                        cswLines.Add(R("", "", g.Key + ":"));
                        var grp = g.GroupBy(x => new { Rng = R3(x.Item2), Cao = R3(x.Item3) });
                        foreach (var d2 in grp)
                        {
                            int sl = d2.Count();
                            double kl = sl * d2.Key.Rng * d2.Key.Cao;
                            totalCsw += kl;
                            string tên = "CS " + Fmt(d2.Key.Rng) + "x" + Fmt(d2.Key.Cao);
                            cswLines.Add(new string[] { "", "", tên + ": " + sl + "*" + Fmt(d2.Key.Rng) + "*" + Fmt(d2.Key.Cao) + " = " + FmtKL(kl), "", "", "", "", tên, sl.ToString(), Fmt(d2.Key.Rng), "", Fmt(d2.Key.Cao) });
                        }
                    }
                    dt.Rows.Add(sttCounter++.ToString(),"TTS","Cửa sổ","m2",FmtKL(totalCsw),"5123580","","","","","","");
                    foreach(var l in cswLines) dt.Rows.Add(l);
                }

                // The file is written only after this dialog returns OK; cancelling it ends the
                // command with nothing written.
                var sfd = new System.Windows.Forms.SaveFileDialog();
                sfd.Title = "Xuất khối lượng ra phần mềm ESPRO";
                sfd.Filter = "sxCAD ESP File (*.esp)|*.esp";
                sfd.FileName = "sxCAD_Revit_QTO";
                sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
                if (sfd.ShowDialog() != System.Windows.Forms.DialogResult.OK) return Autodesk.Revit.UI.Result.Cancelled;
                string path = sfd.FileName;
                // WriteSchema embeds the column schema, so the file can be loaded back into a
                // DataTable with ReadXml.
                dt.WriteXml(path, XmlWriteMode.WriteSchema);

                // Counts are elements, not grouped lines; the door count includes doors and
                // openings added from the walls' inserts.
                TaskDialog.Show("Revit → sxCAD (.esp)",
                    $"Đã xuất khối lượng thành công!\n" +
                    $"Cột: {colData.Count}  |  Dầm: {bmData.Count}\n" +
                    $"Sàn: {flData.Count}  |  Tường: {wlData.Count}\n" +
                    $"Cửa đi: {cdList.Count}  |  Cửa sổ: {cswList.Count}\n\n" +
                    $"File: {path}");
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception ex) { TaskDialog.Show("Lỗi", ex.Message + "\n" + ex.StackTrace); return Autodesk.Revit.UI.Result.Failed; }
        }

        /// <summary>
        /// These kind tests match a substring of the category name, so any category whose name
        /// contains the word qualifies; an element without a category never matches.
        /// </summary>
        bool IsColumn(Element e)
        {
            return e.Category != null && e.Category.Name.Contains("Column");
        }

        bool IsFraming(Element e)
        {
            return e.Category != null && e.Category.Name.Contains("Framing");
        }

        bool IsFloor(Element e)
        {
            return e.Category != null && e.Category.Name.Contains("Floor");
        }

        /// <summary>
        /// Categories whose names contain "Curtain" are excluded even though they also contain
        /// "Wall".
        /// </summary>
        bool IsWall(Element e)
        {
            return e.Category != null && e.Category.Name.Contains("Wall") && !e.Category.Name.Contains("Curtain");
        }

        /// <summary>
        /// Doors and windows are matched by built-in category id, not by name.
        /// </summary>
        bool IsDoor(Element e)
        {
            if (e.Category == null) return false;
            return e.Category.Id.Value == (long)BuiltInCategory.OST_Doors;
        }

        bool IsWindow(Element e)
        {
            if (e.Category == null) return false;
            return e.Category.Id.Value == (long)BuiltInCategory.OST_Windows;
        }

        /// <summary>
        /// Returns column width, depth and height in metres, rounded to 4 decimals. Width and depth
        /// come from parameters named b/B and h/H, else from the smaller and larger plan extents of
        /// the bounding box. Height always comes from the bounding box.
        /// </summary>
        void GetColumnDimM(Element e, out double bM, out double hM, out double chieuCaoM)
        {
            bM = 0; hM = 0; chieuCaoM = 0;
            var bb = e.get_BoundingBox(null);
            // Without a bounding box all three outputs stay 0, because the 0.001 floor below is
            // not reached.
            if (bb == null) return;
            double dx = Math.Abs(bb.Max.X - bb.Min.X);
            double dy = Math.Abs(bb.Max.Y - bb.Min.Y);
            double dz = Math.Abs(bb.Max.Z - bb.Min.Z);

            // Lower-case names are tried before upper-case ones.
            var bP = e.LookupParameter("b") ?? e.LookupParameter("B");
            var hP = e.LookupParameter("h") ?? e.LookupParameter("H");
            double bF = (bP != null) ? bP.AsDouble() : Math.Min(dx, dy);
            double hF = (hP != null) ? hP.AsDouble() : Math.Max(dx, dy);

            // Sanity Check: Nếu bF (Width param) có vẻ sai (giống H), dùng BoundingBox trục ngang
            if (bP != null && hP != null && Math.Abs(bF - hF) < 0.001)
            {
                // When both parameters exist and agree within 0.001 ft, bounding-box extents
                // replace them, so a square 0.4 × 0.4 m column also takes its size from the
                // bounding box.
                bF = Math.Min(dx, dy);
                hF = Math.Max(dx, dy);
            }

            // 0.3048 converts Revit's internal feet to metres.
            chieuCaoM = Math.Round(dz * 0.3048, 4);

            bM = Math.Round(bF * 0.3048, 4);
            hM = Math.Round(hF * 0.3048, 4);
            
            // Zero or negative sizes become 0.001 m, so such columns still get a line with
            // positive products.
            if (bM <= 0) bM = 0.001;
            if (hM <= 0) hM = 0.001;
            if (chieuCaoM <= 0) chieuCaoM = 0.001;
        }

        /// <summary>
        /// Like GetColumnDimM but for framing: width from b/B or the smaller plan extent, depth
        /// from h/H or the vertical extent, and length from Length or the larger plan extent. All
        /// values are in metres, rounded to 4 decimals, with a 0.001 floor unless the bounding box
        /// is missing.
        /// </summary>
        void GetBeamDimM(Element e, out double bM, out double hM, out double lM)
        {
            bM = 0; hM = 0; lM = 0;
            var bb = e.get_BoundingBox(null);
            if (bb == null) return;
            double dx = Math.Abs(bb.Max.X - bb.Min.X);
            double dy = Math.Abs(bb.Max.Y - bb.Min.Y);
            double dz = Math.Abs(bb.Max.Z - bb.Min.Z);

            var bP = e.LookupParameter("b") ?? e.LookupParameter("B");
            var hP = e.LookupParameter("h") ?? e.LookupParameter("H");
            var lP = e.LookupParameter("Length");

            bM = Math.Round(((bP != null) ? bP.AsDouble() : Math.Min(dx, dy)) * 0.3048, 4);
            hM = Math.Round(((hP != null) ? hP.AsDouble() : dz) * 0.3048, 4);
            lM = Math.Round(((lP != null) ? lP.AsDouble() : Math.Max(dx, dy)) * 0.3048, 4);
            
            if (bM <= 0) bM = 0.001;
            if (hM <= 0) hM = 0.001;
            if (lM <= 0) lM = 0.001;
        }

        /// <summary>
        /// Thickness in feet: the Thickness parameter, else the bounding box height, else 0;
        /// callers convert units.
        /// </summary>
        double GetSlabThickness(Element e)
        {
            var tParam = e.LookupParameter("Thickness");
            if (tParam != null) return tParam.AsDouble();
            var bb = e.get_BoundingBox(null);
            if (bb != null) return Math.Abs(bb.Max.Z - bb.Min.Z);
            return 0;
        }

        /// <summary>
        /// Thickness in metres, rounded to 3 decimals; 0 when the element has neither parameter nor
        /// bounding box.
        /// </summary>
        double GetSlabThicknessM(Element e)
        {
            return Math.Round(GetSlabThickness(e) * 0.3048, 3);
        }

        /// <summary>
        /// Width tries Width then Rough Width, and height tries Height then Rough Height. A value
        /// still zero falls back to the bounding box: width to the larger plan extent and height to
        /// the vertical extent.
        /// </summary>
        void GetDoorWindowDimM(Element e, out double rongM, out double caoM)
        {
            rongM = 0; caoM = 0;
            var wP = e.LookupParameter("Width") ?? e.LookupParameter("Rough Width");
            var hP = e.LookupParameter("Height") ?? e.LookupParameter("Rough Height");
            if (wP != null) rongM = Math.Round(wP.AsDouble() * 0.3048, 4);
            if (hP != null) caoM = Math.Round(hP.AsDouble() * 0.3048, 4);

            // Each dimension is replaced only if it is still zero, so a usable parameter value is
            // kept while the other one falls back.
            if (rongM <= 0 || caoM <= 0)
            {
                var bb = e.get_BoundingBox(null);
                if (bb != null)
                {
                    double dx = Math.Abs(bb.Max.X - bb.Min.X) * 0.3048;
                    double dy = Math.Abs(bb.Max.Y - bb.Min.Y) * 0.3048;
                    double dz = Math.Abs(bb.Max.Z - bb.Min.Z) * 0.3048;
                    if (rongM <= 0) rongM = Math.Round(Math.Max(dx, dy), 4);
                    if (caoM <= 0) caoM = Math.Round(dz, 4);
                }
            }
            // Unlike the column and beam helpers, the 0.001 m floor applies even when there is no
            // bounding box.
            if (rongM <= 0) rongM = 0.001;
            if (caoM <= 0) caoM = 0.001;
        }

        /// <summary>
        /// Plan area of a floor in m², computed from its largest solid; returns 0 when no solid is
        /// found.
        /// </summary>
        double GetFloorAreaM2(Element e)
        {
            var solid = GetSolid(e);
            if (solid == null) return 0;
            // area = Volume / t — diện tích bề mặt (VK sàn + Bê tông sàn)
            double t = GetSlabThickness(e); if (t <= 0) t = 0.01;
            // Cubic feet ÷ feet gives ft², and 0.09290304 converts ft² to m²: a 500 ft³ slab 0.5
            // ft thick gives 1000 ft² ≈ 92.903 m². A thickness of zero or less is first replaced
            // by 0.01 ft so the division is defined.
            return Math.Round(solid.Volume / t * 0.09290304, 3); // ft² → m²
        }

        string Fmt(double v) { return v.ToString(lenprec); }
        string FmtKL(double v) { return v.ToString(klprec); }
        /// <summary>
        /// Rounding for grouping keys, so sizes equal to 2 or 3 decimals share one line.
        /// </summary>
        double R2(double v) { return Math.Round(v, 2); }
        double R3(double v) { return Math.Round(v, 3); }

        /// <summary>
        /// Builds a 12-cell row with only the first three cells set, used for level and beam-group
        /// heading rows in the description column.
        /// </summary>
        string[] R(string a, string b, string c) { return new string[]{a,b,c,"","","","","","","","","" }; }

        /// <summary>
        /// Returns the name of the element's level, or a fixed placeholder label when none is
        /// found; this name is the grouping key in every section and in slabByLv.
        /// </summary>
        string GetLevelName(Document doc, Element e)
        {
            // The ?? chain takes the first of these parameters the element has, not the first
            // holding a valid level. If that one holds no valid id, later ones are not tried and
            // the code falls through to LevelId.
            var p = e.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                 ?? e.get_Parameter(BuiltInParameter.SCHEDULE_LEVEL_PARAM)
                 ?? e.get_Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
                 ?? e.get_Parameter(BuiltInParameter.LEVEL_PARAM)
                 ?? e.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                 ?? e.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM);
            if (p != null)
            {
                var lvId = p.AsElementId();
                if (lvId != null && lvId != ElementId.InvalidElementId)
                {
                    var lv = doc.GetElement(lvId);
                    if (lv != null) return lv.Name;
                }
            }
            // Fallback for elements whose level parameter gave no usable level.
            if (e.LevelId != null && e.LevelId != ElementId.InvalidElementId)
            {
                var lv = doc.GetElement(e.LevelId);
                if (lv != null) return lv.Name;
            }
            // All elements without a level share this one group.
            return "Không xác định";
        }

        /// <summary>
        /// Returns the largest-volume solid in the element's top-level geometry and one level of
        /// instance geometry, or null when none has positive volume.
        /// </summary>
        Solid GetSolid(Element e)
        {
            var opts = new Options { ComputeReferences = true };
            var geo = e.get_Geometry(opts);
            if (geo == null) return null;
            Solid best = null;
            double maxVol = 0;
            foreach (var obj in geo)
            {
                var sol = obj as Solid;
                if (sol != null && sol.Volume > maxVol) { maxVol = sol.Volume; best = sol; }
                else if (obj is GeometryInstance inst)
                {
                    // GetInstanceGeometry gives geometry placed in model coordinates, so solids
                    // from family instances can be intersected with other elements' solids.
                    var instGeo = inst.GetInstanceGeometry();
                    if (instGeo != null) foreach (var io in instGeo)
                    {
                        var isol = io as Solid;
                        if (isol != null && isol.Volume > maxVol) { maxVol = isol.Volume; best = isol; }
                    }
                }
            }
            return best;
        }
    }
}
