' Builds a quantity takeoff of formwork, concrete and plaster for columns, beams and slabs from
' polylines that carry the module's XData, and fills column dimension text boxes from distances
' picked in the drawing. Lay_Khoi_luong_MBKC selects tagged polylines and wraps each in
' info_KLMBKC. It merges entries that compare equal into groups with a Count, then computes nine
' sections as rows of four strings. Those rows replace the contents of Data123, and the
' next-to-last tab is selected. The four button handlers each prompt for a distance in the editor
' and write it into one text box; nothing in this file reads those boxes back.
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.Math
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

#Region "Khối lượng móng băng khung chữ thập"
    ''' <summary>
    ''' Works in one pass: selection, grouping, then nine sections appended to List123 in a fixed
    ''' order, each as one summary row followed by one detail row per group. Every row has four
    ''' cells: number, description, unit and quantity. Detail rows leave the number, unit and
    ''' quantity empty and put the formula text and its result in the description. Each section
    ''' total is the sum of kl123 × Count over all groups.
    ''' </summary>
    Public Sub Lay_Khoi_luong_MBKC()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' The filter joins a type test and an XData test. '*POLYLINE' is a wildcard over the
        ' polyline entity names. The XDataStart marker followed by a 1001 application name keeps
        ' only entities that carry XData registered under APP_XDATA_KLMBKC.
        Dim stype(2) As TypedValue
        stype(0) = New TypedValue(DxfCode.Start, "*POLYLINE")
        stype(1) = New TypedValue(DxfCode.XDataStart)
        stype(2) = New TypedValue(1001, mdl_mbkc.APP_XDATA_KLMBKC)
        Dim sf As New SelectionFilter(stype)
        Dim psr As PromptSelectionResult = ed.GetSelection(sf)
        ' A cancelled or failed selection returns here before the grid or the tab is touched, so
        ' the previous results stay on screen.
        If psr.Status <> PromptStatus.OK Then Exit Sub
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim List123 As New List(Of List(Of String))
        ' Every object inside is opened ForRead; the transaction is used only to read the selected
        ' curves.
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
            Dim list_cv As New List(Of info_KLMBKC)
            For Each slObj In psr.Value
                Dim cv As Curve = TryCast(trans.GetObject(slObj.ObjectId, OpenMode.ForRead), Curve)
                ' Each object is checked again even though the filter matched it: a non-Curve, or
                ' a curve without this application's XData, jumps to dd1, which just moves on to
                ' the next selected object.
                If cv Is Nothing Then GoTo dd1
                If cv.GetXDataForApplication(mdl_mbkc.APP_XDATA_KLMBKC) Is Nothing Then GoTo dd1
                ' The dimension and count fields read in every section below (Soluong_cot,
                ' Soluong_san, H_cot, L_dam_x and the rest) belong to this info_KLMBKC object.
                Dim cacella As New info_KLMBKC(cv)
                list_cv.Add(cacella)
dd1:
            Next

            ' Groups identical items using the = operator of info_KLMBKC. The first item of each
            ' group stays in list123_klmbkc as its representative; each later match only raises
            ' that representative's Count and adds its curve to CVS. Example: three outlines where
            ' the first and third compare equal give two groups, and the first one's Count is
            ' raised once. Each item searches the list linearly, so the grouping is quadratic in
            ' the selection size.
            Dim list123_klmbkc As New List(Of info_KLMBKC)
            For Each cacella In list_cv
                Dim klmm As info_KLMBKC = list123_klmbkc.FirstOrDefault(Function(k) k = cacella)
                If klmm IsNot Nothing Then
                    klmm.Count += 1
                    klmm.CVS.Add(cacella.Curve)
                Else
                    list123_klmbkc.Add(cacella)
                    ' CVS is created only for representatives, and the representative's own curve
                    ' goes into it first; merged items never get a collection of their own.
                    cacella.CVS = New DBObjectCollection
                    cacella.CVS.Add(cacella.Curve)
                End If

            Next

            ' The header row's four captions fix the cell order that every summary and detail row
            ' below follows.
            Dim list_cols As New List(Of String)
            list_cols.Add("STT")
            list_cols.Add("Nội dung công việc")
            list_cols.Add("Đơn vị")
            list_cols.Add("Khối lượng")
            List123.Add(list_cols)

            '************************************************************************************
            list_cols = New List(Of String)
            ' Summary row for section 1. Its quantity cell is added only after the loop, once
            ' Klcot1 holds the total, and the row goes into List123 ahead of its detail rows.
            list_cols.Add("1")
            list_cols.Add("Ván khuôn cột")
            list_cols.Add("m2")
            Dim List_temp_c1 As New List(Of List(Of String))
            Dim Klcot1 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c1 As New List(Of String)
                ' Column formwork for one outline, taken as (columns per slab) × (column perimeter
                ' × H_cot, minus the slab thickness bands). Example: Soluong_cot 4, Soluong_san 2,
                ' H_cot 3, X 0.3, Y 0.4, H_san 0.1 gives 2×(3×2×0.7 − 2×0.1×2×0.7) = 2×(4.2 − 0.28) =
                ' 7.84. Soluong_san must not be zero, since it is a divisor.
                Dim kl123 = klm_m.Soluong_cot / klm_m.Soluong_san * (klm_m.H_cot * 2 * (klm_m.X_cot + klm_m.Y_cot) _
                - klm_m.Soluong_san * klm_m.H_san * 2 * (klm_m.X_cot + klm_m.Y_cot))
                ' Detail row. The formula string repeats the kl123 expression term by term, so any
                ' change to the calculation must also be made in the text. When Count > 1 the text
                ' is wrapped as 'Count*(...)', and the shown result is kl123 × Count. The group
                ' number is the 1-based position of the representative in list123_klmbkc.
                list_col_c1.Add("")
                list_col_c1.Add("CỘT" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.Soluong_cot / klm_m.Soluong_san, 2) & "*(" & ToStr(klm_m.H_cot, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(klm_m.X_cot, 2) _
                 & "+" & ToStr(klm_m.Y_cot, 2) & ")-" & ToStr(klm_m.Soluong_san, 2) & "*" & ToStr(klm_m.H_san, 2) _
                 & "*" & ToStr(2, 2) & "*(" & ToStr(klm_m.X_cot, 2) & "+" & ToStr(klm_m.Y_cot, 2) & "))" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c1.Add("")
                list_col_c1.Add("")

                Klcot1 += kl123 * klm_m.Count
                List_temp_c1.Add(list_col_c1)
            Next
            ' The total is appended now that the loop has run. This completes the summary row,
            ' which is then added before the detail rows collected in List_temp_c1.
            list_cols.Add(ToStr(Klcot1, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c1)

            'Cốp pha dầm
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("2")
            list_cols.Add("Ván khuôn dầm")
            list_cols.Add("m2")
            Dim List_temp_c2 As New List(Of List(Of String))
            Dim Klcot2 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c2 As New List(Of String)
                ' Beam formwork: for each direction, count × length × (bottom width + two sides of
                ' depth), minus for each column a band of height H_dam_y around the column
                ' perimeter. Example: sl_dam_x 2, L_dam_x 3, B_dam_x 0.2, H_dam_x 0.3 give 2×3×0.8
                ' = 4.8. The same values in y add another 4.8. Then 4 columns with H_dam_y 0.3,
                ' X_cot 0.3 and Y_cot 0.4 remove 4×0.3×2×0.7 = 1.68, leaving 7.92.
                Dim kl123 = klm_m.sl_dam_x * klm_m.L_dam_x * (klm_m.B_dam_x + 2 * klm_m.H_dam_x) _
                + klm_m.sl_dam_y * klm_m.L_dam_y * (klm_m.B_dam_y + 2 * klm_m.H_dam_y) _
                - klm_m.Soluong_cot * (klm_m.H_dam_y * 2 * (klm_m.X_cot + klm_m.Y_cot))
                list_col_c2.Add("")
                ' The text shows the column deduction as 'Soluong_cot*(H_dam_y*2*(X+Y))', matching
                ' the grouping of the expression above.
                list_col_c2.Add("DẦM" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.sl_dam_x, 2) & "*" & ToStr(klm_m.L_dam_x, 2) & "*(" & ToStr(klm_m.B_dam_x, 2) _
                 & "+" & ToStr(2, 2) & "*" & ToStr(klm_m.H_dam_x, 2) & ")+" & ToStr(klm_m.sl_dam_y, 2) & "*" & ToStr(klm_m.L_dam_y, 2) _
                 & "*(" & ToStr(klm_m.B_dam_y, 2) & "+" & ToStr(2, 2) & "*" & ToStr(klm_m.H_dam_y, 2) & ")-" & ToStr(klm_m.Soluong_cot, 2) _
                 & "*(" & ToStr(klm_m.H_dam_y, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(klm_m.X_cot, 2) & "+" & ToStr(klm_m.Y_cot, 2) & "))" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c2.Add("")
                list_col_c2.Add("")

                Klcot2 += kl123 * klm_m.Count
                List_temp_c2.Add(list_col_c2)
            Next
            list_cols.Add(ToStr(Klcot2, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c2)

            'Cốp pha sàn
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("3")
            list_cols.Add("Ván khuôn sàn")
            list_cols.Add("m2")
            Dim List_temp_c3 As New List(Of List(Of String))
            Dim Klcot3 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c3 As New List(Of String)
                ' Slab formwork per slab: plan area plus the edge strip 2 × H_san × (Lx_san +
                ' Ly_san), minus the column footprints per slab and the beam bottoms; the result
                ' is multiplied by Soluong_san. Example: Soluong_san 2, Lx_san 4, Ly_san 5, H_san
                ' 0.1, 4 columns of 0.3×0.4, and beams of 2×3×0.2 in each direction give 20 + 1.8
                ' − 0.24 − 1.2 − 1.2 = 19.16, then × 2 = 38.32.
                Dim kl123 = klm_m.Soluong_san * (klm_m.Lx_san * klm_m.Ly_san + 2 * klm_m.H_san * (klm_m.Lx_san + klm_m.Ly_san) _
                - klm_m.Soluong_cot / klm_m.Soluong_san * klm_m.X_cot * klm_m.Y_cot _
                - klm_m.sl_dam_x * klm_m.L_dam_x * klm_m.B_dam_x _
                - klm_m.sl_dam_y * klm_m.L_dam_y * klm_m.B_dam_y)
                list_col_c3.Add("")
                list_col_c3.Add("SÀN" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.Soluong_san, 2) & "*(" & ToStr(klm_m.Lx_san, 2) & "*" & ToStr(klm_m.Ly_san, 2) _
                 & "+" & ToStr(2, 2) & "*" & ToStr(klm_m.H_san, 2) & "*(" & ToStr(klm_m.Lx_san, 2) _
                 & "+" & ToStr(klm_m.Ly_san, 2) & ")-" & ToStr(klm_m.Soluong_cot / klm_m.Soluong_san, 2) & "*" & ToStr(klm_m.X_cot, 2) & "*" & ToStr(klm_m.Y_cot, 2) _
                 & "-" & ToStr(klm_m.sl_dam_x, 2) & "*" & ToStr(klm_m.L_dam_x, 2) & "*" & ToStr(klm_m.B_dam_x, 2) _
                 & "-" & ToStr(klm_m.sl_dam_y, 2) & "*" & ToStr(klm_m.L_dam_y, 2) & "*" & ToStr(klm_m.B_dam_y, 2) & ")" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c3.Add("")
                list_col_c3.Add("")

                Klcot3 += kl123 * klm_m.Count
                List_temp_c3.Add(list_col_c3)
            Next
            list_cols.Add(ToStr(Klcot3, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c3)

            'Bê tông cột
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("4")
            list_cols.Add("Bê tông cột")
            list_cols.Add("m3")
            Dim List_temp_c4 As New List(Of List(Of String))
            Dim Klcot4 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c4 As New List(Of String)
                ' Column concrete: columns per slab × cross-section X_cot × Y_cot × (H_cot minus
                ' Soluong_san slab thicknesses). Example: 4 columns, 2 slabs, H_cot 3, a 0.3×0.4
                ' section and H_san 0.1 give 2 × (0.36 − 0.024) = 0.672.
                Dim kl123 = klm_m.Soluong_cot / klm_m.Soluong_san * (klm_m.H_cot * klm_m.X_cot * klm_m.Y_cot _
                - klm_m.Soluong_san * klm_m.H_san * klm_m.X_cot * klm_m.Y_cot)
                list_col_c4.Add("")
                list_col_c4.Add("CỘT" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.Soluong_cot / klm_m.Soluong_san, 2) & "*(" & ToStr(klm_m.H_cot, 2) _
                 & "*" & ToStr(klm_m.X_cot, 2) & "*" & ToStr(klm_m.Y_cot, 2) _
                 & "-" & ToStr(klm_m.Soluong_san, 2) & "*" & ToStr(klm_m.H_san, 2) _
                 & "*" & ToStr(klm_m.X_cot, 2) & "*" & ToStr(klm_m.Y_cot, 2) & ")" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c4.Add("")
                list_col_c4.Add("")

                Klcot4 += kl123 * klm_m.Count
                List_temp_c4.Add(list_col_c4)
            Next
            list_cols.Add(ToStr(Klcot4, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c4)

            'Bê tông dầm
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("5")
            list_cols.Add("Bê tông dầm")
            list_cols.Add("m3")
            Dim List_temp_c5 As New List(Of List(Of String))
            Dim Klcot5 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c5 As New List(Of String)
                ' Beam concrete: Soluong_san × (beam volume in x + beam volume in y). One H_dam_y
                ' × X_cot × Y_cot block per column is then subtracted outside the slab multiplier.
                ' Example with the values above: 2 × (0.36 + 0.36) − 4 × 0.3 × 0.12 = 1.44 − 0.144
                ' = 1.296.
                Dim kl123 = klm_m.Soluong_san * (klm_m.sl_dam_x * klm_m.L_dam_x * klm_m.B_dam_x * klm_m.H_dam_x _
                + klm_m.sl_dam_y * klm_m.L_dam_y * klm_m.B_dam_y * klm_m.H_dam_y) _
                - klm_m.Soluong_cot * klm_m.H_dam_y * klm_m.X_cot * klm_m.Y_cot
                list_col_c5.Add("")
                ' The text keeps the same grouping: the slab multiplier covers only the two beam
                ' terms, and the column term sits in its own parentheses after the minus sign.
                list_col_c5.Add("DẦM" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.Soluong_san, 2) & "*((" & ToStr(klm_m.sl_dam_x, 2) & "*" & ToStr(klm_m.L_dam_x, 2) _
                 & "*" & ToStr(klm_m.B_dam_x, 2) & "*" & ToStr(klm_m.H_dam_x, 2) _
                 & ")+(" & ToStr(klm_m.sl_dam_y, 2) & "*" & ToStr(klm_m.L_dam_y, 2) _
                 & "*" & ToStr(klm_m.B_dam_y, 2) & "*" & ToStr(klm_m.H_dam_y, 2) _
                 & "))-(" & ToStr(klm_m.Soluong_cot, 2) & "*" & ToStr(klm_m.H_dam_y, 2) _
                 & "*" & ToStr(klm_m.X_cot, 2) & "*" & ToStr(klm_m.Y_cot, 2) & ")" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c5.Add("")
                list_col_c5.Add("")

                Klcot5 += kl123 * klm_m.Count
                List_temp_c5.Add(list_col_c5)
            Next
            list_cols.Add(ToStr(Klcot5, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c5)

            'Bê tông sàn
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("6")
            list_cols.Add("Bê tông sàn")
            list_cols.Add("m3")
            Dim List_temp_c6 As New List(Of List(Of String))
            Dim Klcot6 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c6 As New List(Of String)
                ' Slab concrete is the gross slab volume with no column or beam deduction; for
                ' example 2 × 4 × 5 × 0.1 = 4.
                Dim kl123 = klm_m.Soluong_san * klm_m.Lx_san * klm_m.Ly_san * klm_m.H_san
                list_col_c6.Add("")
                ' This string has no inner parentheses, so with Count > 1 it reads
                ' 'Count*(a*b*c*d)'.
                list_col_c6.Add("SÀN" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                & ToStr(klm_m.Soluong_san, 2) & "*" & ToStr(klm_m.Lx_san, 2) _
                & "*" & ToStr(klm_m.Ly_san, 2) _
                & "*" & ToStr(klm_m.H_san, 2) & If(klm_m.Count > 1, ")", "") _
                & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c6.Add("")
                list_col_c6.Add("")

                Klcot6 += kl123 * klm_m.Count
                List_temp_c6.Add(list_col_c6)
            Next
            list_cols.Add(ToStr(Klcot6, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c6)

            'Diện tích trát cột
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("7")
            list_cols.Add("Diện tích trát cột")
            list_cols.Add("m2")
            Dim List_temp_c7 As New List(Of List(Of String))
            Dim Klcot7 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c7 As New List(Of String)
                ' Uses exactly the expression of section 1, so the column plaster total equals the
                ' column formwork total. Keeping them equal after an edit means changing both
                ' expressions and both strings.
                Dim kl123 = klm_m.Soluong_cot / klm_m.Soluong_san * (klm_m.H_cot * 2 * (klm_m.X_cot + klm_m.Y_cot) _
                - klm_m.Soluong_san * klm_m.H_san * 2 * (klm_m.X_cot + klm_m.Y_cot))
                list_col_c7.Add("")
                list_col_c7.Add("CỘT" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.Soluong_cot / klm_m.Soluong_san, 2) & "*(" & ToStr(klm_m.H_cot, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(klm_m.X_cot, 2) _
                 & "+" & ToStr(klm_m.Y_cot, 2) & ")-" & ToStr(klm_m.Soluong_san, 2) & "*" & ToStr(klm_m.H_san, 2) _
                 & "*" & ToStr(2, 2) & "*(" & ToStr(klm_m.X_cot, 2) & "+" & ToStr(klm_m.Y_cot, 2) & "))" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c7.Add("")
                list_col_c7.Add("")

                Klcot7 += kl123 * klm_m.Count
                List_temp_c7.Add(list_col_c7)
            Next
            list_cols.Add(ToStr(Klcot7, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c7)

            'Diện tích trát dầm
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("8")
            list_cols.Add("Diện tích trát dầm")
            list_cols.Add("m2")
            Dim List_temp_c8 As New List(Of List(Of String))
            Dim Klcot8 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c8 As New List(Of String)
                ' Same expression and text as the beam formwork in section 2.
                Dim kl123 = klm_m.sl_dam_x * klm_m.L_dam_x * (klm_m.B_dam_x + 2 * klm_m.H_dam_x) _
                + klm_m.sl_dam_y * klm_m.L_dam_y * (klm_m.B_dam_y + 2 * klm_m.H_dam_y) _
                - klm_m.Soluong_cot * (klm_m.H_dam_y * 2 * (klm_m.X_cot + klm_m.Y_cot))
                list_col_c8.Add("")
                list_col_c8.Add("DẦM" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.sl_dam_x, 2) & "*" & ToStr(klm_m.L_dam_x, 2) & "*(" & ToStr(klm_m.B_dam_x, 2) _
                 & "+" & ToStr(2, 2) & "*" & ToStr(klm_m.H_dam_x, 2) & ")+" & ToStr(klm_m.sl_dam_y, 2) & "*" & ToStr(klm_m.L_dam_y, 2) _
                 & "*(" & ToStr(klm_m.B_dam_y, 2) & "+" & ToStr(2, 2) & "*" & ToStr(klm_m.H_dam_y, 2) & ")-" & ToStr(klm_m.Soluong_cot, 2) _
                 & "*(" & ToStr(klm_m.H_dam_y, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(klm_m.X_cot, 2) & "+" & ToStr(klm_m.Y_cot, 2) & "))" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c8.Add("")
                list_col_c8.Add("")

                Klcot8 += kl123 * klm_m.Count
                List_temp_c8.Add(list_col_c8)
            Next
            list_cols.Add(ToStr(Klcot8, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c8)

            'Diện tích trát sàn
            '************************************************************************************
            list_cols = New List(Of String)
            list_cols.Add("9")
            list_cols.Add("Diện tích trát sàn")
            list_cols.Add("m2")
            Dim List_temp_c9 As New List(Of List(Of String))
            Dim Klcot9 As Double = 0
            For Each klm_m As info_KLMBKC In list123_klmbkc
                Dim list_col_c9 As New List(Of String)
                ' Same expression and text as the slab formwork in section 3, including the
                ' division by Soluong_san in the column term.
                Dim kl123 = klm_m.Soluong_san * (klm_m.Lx_san * klm_m.Ly_san + 2 * klm_m.H_san * (klm_m.Lx_san + klm_m.Ly_san) _
                - klm_m.Soluong_cot / klm_m.Soluong_san * klm_m.X_cot * klm_m.Y_cot _
                - klm_m.sl_dam_x * klm_m.L_dam_x * klm_m.B_dam_x _
                - klm_m.sl_dam_y * klm_m.L_dam_y * klm_m.B_dam_y)
                list_col_c9.Add("")
                list_col_c9.Add("SÀN" & list123_klmbkc.IndexOf(klm_m) + 1 & ": " & If(klm_m.Count > 1, klm_m.Count & "*(", "") _
                 & ToStr(klm_m.Soluong_san, 2) & "*(" & ToStr(klm_m.Lx_san, 2) & "*" & ToStr(klm_m.Ly_san, 2) _
                 & "+" & ToStr(2, 2) & "*" & ToStr(klm_m.H_san, 2) & "*(" & ToStr(klm_m.Lx_san, 2) _
                 & "+" & ToStr(klm_m.Ly_san, 2) & ")-" & ToStr(klm_m.Soluong_cot / klm_m.Soluong_san, 2) & "*" & ToStr(klm_m.X_cot, 2) & "*" & ToStr(klm_m.Y_cot, 2) _
                 & "-" & ToStr(klm_m.sl_dam_x, 2) & "*" & ToStr(klm_m.L_dam_x, 2) & "*" & ToStr(klm_m.B_dam_x, 2) _
                 & "-" & ToStr(klm_m.sl_dam_y, 2) & "*" & ToStr(klm_m.L_dam_y, 2) & "*" & ToStr(klm_m.B_dam_y, 2) & ")" & If(klm_m.Count > 1, ")", "") _
                 & " = " & ToStr(kl123 * klm_m.Count, 2))
                list_col_c9.Add("")
                list_col_c9.Add("")

                Klcot9 += kl123 * klm_m.Count
                List_temp_c9.Add(list_col_c9)
            Next
            list_cols.Add(ToStr(Klcot9, 2))
            List123.Add(list_cols)
            List123.AddRange(List_temp_c9)

            ' Commit ends the transaction; List123 holds only strings, so it is still used after
            ' the Using block closes.
            trans.Commit()
        End Using

        ' The grid is cleared only when rows were produced. Each inner list becomes one row, and
        ' its four values fill the cells in header order.
        If List123.Count > 1 Then
            Data123.Rows.Clear()
            For Each row_list As List(Of String) In List123
                Data123.Rows.Add(row_list.ToArray)
            Next
        End If


        ' The next-to-last tab is selected whether or not the grid was refilled.
        TabControl1.SelectedIndex = TabControl1.TabCount - 2
    End Sub
#End Region

    ''' <summary>
    ''' Prompts in the drawing for a distance (typed, or picked as two points) and copies it into
    ''' txt_Xcot. A cancelled prompt leaves the box unchanged. The value is written with the default
    ''' Double formatting of the current culture.
    ''' </summary>
    Private Sub btn_Xcot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Xcot.Click
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim op1 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Bx")
        Dim rs1 As PromptDoubleResult = ed.GetDistance(op1)
        If rs1.Status = PromptStatus.OK Then
            ' The 0.001 floor rejects zero and near-zero results, such as picking the same point
            ' twice, so those also leave the text box as it was.
            If rs1.Value > 0.001 Then
                txt_Xcot.Text = rs1.Value.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as btn_Xcot_Click, with its own prompt text, filling txt_X1cot.
    ''' </summary>
    Private Sub btn_X1cot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_X1cot.Click
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim op1 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Mép trái")
        Dim rs1 As PromptDoubleResult = ed.GetDistance(op1)
        If rs1.Status = PromptStatus.OK Then
            If rs1.Value > 0.001 Then
                txt_X1cot.Text = rs1.Value.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as btn_Xcot_Click, with its own prompt text, filling txt_Ycot.
    ''' </summary>
    Private Sub btn_Ycot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ycot.Click
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim op1 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Hy")
        Dim rs1 As PromptDoubleResult = ed.GetDistance(op1)
        If rs1.Status = PromptStatus.OK Then
            If rs1.Value > 0.001 Then
                txt_Ycot.Text = rs1.Value.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as btn_Xcot_Click, with its own prompt text, filling txt_Y1cot.
    ''' </summary>
    Private Sub btn_Y1cot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Y1cot.Click
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim op1 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Mép dưới")
        Dim rs1 As PromptDoubleResult = ed.GetDistance(op1)
        If rs1.Status = PromptStatus.OK Then
            If rs1.Value > 0.001 Then
                txt_Y1cot.Text = rs1.Value.ToString
            End If
        End If
    End Sub
End Class
