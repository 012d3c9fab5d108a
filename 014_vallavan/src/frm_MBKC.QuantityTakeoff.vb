' Builds a nine-section quantity table from tagged polylines in the active drawing and shows it in
' the form's grid. It also has four button handlers that fill text boxes from distances picked in
' the drawing. Lay_Khoi_luong_MBKC selects polylines carrying xdata for APP_XDATA_KLMBKC and wraps
' each one in an info_KLMBKC. It merges entries whose Equal test matches, so each group is
' computed once and multiplied by its Count. Each section emits a total row and then one detail
' row per group that spells out the arithmetic; the rows gather in Data and reach Data123 only
' after the transaction ends.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every row is a list of four strings: index, description, unit and quantity. Section rows
    ''' fill all four columns. Detail rows put their whole formula text in column two and leave the
    ''' other three empty.
    ''' </summary>
    Public Sub Lay_Khoi_luong_MBKC()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' The filter keeps only entities whose DXF name matches *POLYLINE and that carry extended
        ' data registered under APP_XDATA_KLMBKC. A cancelled or empty selection leaves the method
        ' before the grid or the tab is touched.
        Dim dSS = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*POLYLINE"), New TypedValue(DxfCode.XDataStart), New TypedValue(DxfCode.ExtendedDataRegAppName, APP_XDATA_KLMBKC)}))
        If dSS.Status <> PromptStatus.OK Then Exit Sub
        Dim Db = HostApplicationServices.WorkingDatabase
        Dim Data As New List(Of List(Of String))
        Using tran As Transaction = Db.TransactionManager.StartTransaction
            ' The current-space record is opened for write, yet every entity below is only read.
            ' Commit therefore ends the transaction without adding anything.
            Dim ms As BlockTableRecord = TryCast(tran.GetObject(Db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            '
            Dim info_KL As New List(Of info_KLMBKC)
            For Each sl As SelectedObject In dSS.Value
                ' TryCast returns Nothing for any object that is not a Curve, and such objects are
                ' skipped. The xdata check on the next lines drops any entity whose xdata for the
                ' application is missing.
                Dim cur As Curve = TryCast(tran.GetObject(sl.ObjectId, OpenMode.ForRead), Curve)
                If cur Is Nothing Then Continue For
                If cur.GetXDataForApplication(APP_XDATA_KLMBKC) Is Nothing Then Continue For
                Dim kl As New info_KLMBKC(cur)
                info_KL.Add(kl)
            Next
            '
            Dim listKL_CAT As New List(Of info_KLMBKC)
            ' Grouping is by linear search: each entry is compared through Equal with the
            ' representatives found so far. The first match absorbs the entry by raising Count and
            ' adding its curve to CVS. With no match the entry becomes a new representative, and a
            ' fresh CVS is created holding its own curve. Every later quantity uses the
            ' representative's values, so all curves in a group are costed as copies of the first
            ' one.
            For Each kl In info_KL
                Dim found = listKL_CAT.FirstOrDefault(Function(k) k.Equal(kl.Curve))
                If found IsNot Nothing Then
                    found.Count += 1
                    found.CVS.Add(kl.Curve)
                Else
                    listKL_CAT.Add(kl)
                    kl.CVS = New DBObjectCollection
                    kl.CVS.Add(kl.Curve)
                End If
            Next
            '
            Dim row As List(Of String)
            Dim rowST As List(Of String)
            Dim subRows As List(Of List(Of String))
            ' The header row goes in first, so Data holds the header, then each section row
            ' followed directly by its detail rows, in section order 1 to 9.
            row = New List(Of String)
            row.Add("STT")
            row.Add("Nội dung công việc")
            row.Add("Đơn vị")
            row.Add("Khối lượng")
            Data.Add(row)
            '1 - Ván khuôn cột
            Dim ST As Double
            row = New List(Of String)
            row.Add("1")
            row.Add("Ván khuôn cột")
            row.Add("m2")
            '
            subRows = New List(Of List(Of String))
            Dim DKS As Double
            ' ST is reset before every section loop and gathers the Count-scaled quantities of all
            ' groups. Its formatted value is appended as the fourth column of the section row.
            ST = 0
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Column formwork per unit is the column perimeter times height, minus the
                ' slab-thickness band, all scaled by columns per slab. Example: 8 columns, 2 slabs, H_cot 3.6,
                ' X 0.3, Y 0.4, H_san 0.12 gives 4*(3.6*2*0.7 - 2*0.12*2*0.7) = 4*(5.04 - 0.336) =
                ' 18.816. When Soluong_san is 0, the Double division gives Infinity or NaN rather
                ' than an exception.
                DKS = kl.Soluong_cot / kl.Soluong_san * (kl.H_cot * 2 * (kl.X_cot + kl.Y_cot) - kl.Soluong_san * kl.H_san * 2 * (kl.X_cot + kl.Y_cot))
                rowST.Add("")
                ' The label number is the group's 1-based position from IndexOf. When Count is
                ' above 1, the formula is wrapped as Count*( ... ) and the shown result is already
                ' multiplied by Count. For example, a second group with Count 3 reads CỘT2:
                ' 3*(...) = and then three times DKS.
                rowST.Add("CỘT" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.Soluong_cot / kl.Soluong_san, 2) & "*(" & ToStr(kl.H_cot, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(kl.X_cot, 2) & "+" & ToStr(kl.Y_cot, 2) & ")-" & ToStr(kl.Soluong_san, 2) & "*" & ToStr(kl.H_san, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(kl.X_cot, 2) & "+" & ToStr(kl.Y_cot, 2) & "))" & If(kl.Count > 1, ")", "") & " = " & ToStr(DKS * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += DKS * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            ' The section row is added only after its loop, because its total depends on every
            ' group. The detail rows follow it in one AddRange.
            Data.Add(row)
            Data.AddRange(subRows)
            '2
            row = New List(Of String)
            row.Add("2")
            row.Add("Ván khuôn dầm")
            row.Add("m2")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            Dim DTVC As Double
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Beam formwork per group is each beam set's count times length times (bottom
                ' width plus two sides), minus a column deduction that uses H_dam_y. Example:
                ' sl_dam_x 2, L_dam_x 5, B_dam_x 0.2, H_dam_x 0.4 gives 10. sl_dam_y 3, L_dam_y 4,
                ' B_dam_y 0.2, H_dam_y 0.3 gives 9.6. With 4 columns of 0.3 by 0.4, the deduction
                ' is 4*(0.3*2*0.7) = 1.68, so the result is 17.92. No term here is scaled by
                ' Soluong_san.
                DTVC = kl.sl_dam_x * kl.L_dam_x * (kl.B_dam_x + 2 * kl.H_dam_x) + kl.sl_dam_y * kl.L_dam_y * (kl.B_dam_y + 2 * kl.H_dam_y) - kl.Soluong_cot * (kl.H_dam_y * 2 * (kl.X_cot + kl.Y_cot))
                rowST.Add("")
                rowST.Add("DẦM" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.sl_dam_x, 2) & "*" & ToStr(kl.L_dam_x, 2) & "*(" & ToStr(kl.B_dam_x, 2) & "+" & ToStr(2, 2) & "*" & ToStr(kl.H_dam_x, 2) & ")" & "+" & ToStr(kl.sl_dam_y, 2) & "*" & ToStr(kl.L_dam_y, 2) & "*(" & ToStr(kl.B_dam_y, 2) & "+" & ToStr(2, 2) & "*" & ToStr(kl.H_dam_y, 2) & ")-" & ToStr(kl.Soluong_cot, 2) & "*(" & ToStr(kl.H_dam_y, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(kl.X_cot, 2) & "+" & ToStr(kl.Y_cot, 2) & "))" & If(kl.Count > 1, ")", "") & " = " & ToStr(DTVC * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += DTVC * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)
            '3
            row = New List(Of String)
            row.Add("3")
            row.Add("Ván khuôn sàn")
            row.Add("m2")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            Dim DTS As Double
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Slab formwork is Soluong_san times (plan area plus edge strips, minus column and
                ' beam footprints). Example: 2 slabs of 6 by 4 and H_san 0.12 give 24 + 2.4 =
                ' 26.4. Subtracting 8/2*0.3*0.4 = 0.48, 2*5*0.2 = 2 and 3*4*0.2 = 2.4 leaves
                ' 21.52. Doubling gives 43.04.
                DTS = kl.Soluong_san * (kl.Lx_san * kl.Ly_san + 2 * kl.H_san * (kl.Lx_san + kl.Ly_san) - kl.Soluong_cot / kl.Soluong_san * kl.X_cot * kl.Y_cot - kl.sl_dam_x * kl.L_dam_x * kl.B_dam_x - kl.sl_dam_y * kl.L_dam_y * kl.B_dam_y)
                rowST.Add("")
                rowST.Add("SÀN" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.Soluong_san, 2) & "*(" & ToStr(kl.Lx_san, 2) & "*" & ToStr(kl.Ly_san, 2) & "+" & ToStr(2, 2) & "*" & ToStr(kl.H_san, 2) & "*(" & ToStr(kl.Lx_san, 2) & "+" & ToStr(kl.Ly_san, 2) & ")-" & ToStr(kl.Soluong_cot / kl.Soluong_san, 2) & "*" & ToStr(kl.X_cot, 2) & "*" & ToStr(kl.Y_cot, 2) & "-" & ToStr(kl.sl_dam_x, 2) & "*" & ToStr(kl.L_dam_x, 2) & "*" & ToStr(kl.B_dam_x, 2) & "-" & ToStr(kl.sl_dam_y, 2) & "*" & ToStr(kl.L_dam_y, 2) & "*" & ToStr(kl.B_dam_y, 2) & ")" & If(kl.Count > 1, ")", "") & " = " & ToStr(DTS * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += DTS * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)
            ' 4 - Bê tông cột
            row = New List(Of String)
            row.Add("4")
            row.Add("Bê tông cột")
            row.Add("m3")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            Dim KL_CT As Double
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Column concrete is the per-slab column count times (full-height volume minus the
                ' slab-thickness slices). Example: 8 columns, 2 slabs, H_cot 3.6, 0.3 by 0.4,
                ' H_san 0.12 gives 4*(0.432 - 0.0288) = 1.6128. A zero Soluong_san yields Infinity
                ' or NaN here as well.
                KL_CT = kl.Soluong_cot / kl.Soluong_san * (kl.H_cot * kl.X_cot * kl.Y_cot - kl.Soluong_san * kl.H_san * kl.X_cot * kl.Y_cot)
                rowST.Add("")
                rowST.Add("CỘT" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.Soluong_cot / kl.Soluong_san, 2) & "*(" & ToStr(kl.H_cot, 2) & "*" & ToStr(kl.X_cot, 2) & "*" & ToStr(kl.Y_cot, 2) & "-" & ToStr(kl.Soluong_san, 2) & "*" & ToStr(kl.H_san, 2) & "*" & ToStr(kl.X_cot, 2) & "*" & ToStr(kl.Y_cot, 2) & ")" & If(kl.Count > 1, ")", "") & " = " & ToStr(KL_CT * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += KL_CT * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)
            '5 - BÊ TÔNG DẦM
            row = New List(Of String)
            row.Add("5")
            row.Add("Bê tông dầm")
            row.Add("m3")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            Dim KL_DT As Double
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Unlike section 2, the beam volumes here are multiplied by Soluong_san, while the
                ' column deduction is not. Example: 2*(2*5*0.2*0.4 + 3*4*0.2*0.3) = 2*1.52 = 3.04.
                ' The deduction 8*0.3*0.3*0.4 = 0.288 then leaves 2.752. The deduction again uses
                ' H_dam_y only.
                KL_DT = kl.Soluong_san * (kl.sl_dam_x * kl.L_dam_x * kl.B_dam_x * kl.H_dam_x + kl.sl_dam_y * kl.L_dam_y * kl.B_dam_y * kl.H_dam_y) - kl.Soluong_cot * kl.H_dam_y * kl.X_cot * kl.Y_cot
                rowST.Add("")
                rowST.Add("DẦM" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.Soluong_san, 2) & "*((" & ToStr(kl.sl_dam_x, 2) & "*" & ToStr(kl.L_dam_x, 2) & "*" & ToStr(kl.B_dam_x, 2) & "*" & ToStr(kl.H_dam_x, 2) & ")+(" & ToStr(kl.sl_dam_y, 2) & "*" & ToStr(kl.L_dam_y, 2) & "*" & ToStr(kl.B_dam_y, 2) & "*" & ToStr(kl.H_dam_y, 2) & "))-(" & ToStr(kl.Soluong_cot, 2) & "*" & ToStr(kl.H_dam_y, 2) & "*" & ToStr(kl.X_cot, 2) & "*" & ToStr(kl.Y_cot, 2) & ")" & If(kl.Count > 1, ")", "") & " = " & ToStr(KL_DT * kl.Count, 2))

                rowST.Add("")
                rowST.Add("")
                ST += KL_DT * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)
            '6 - BÊ TÔNG SÀN
            row = New List(Of String)
            row.Add("6")
            row.Add("Bê tông sàn")
            row.Add("m3")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            Dim KL_ST As Double
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Slab concrete is a plain box volume per slab: 2 slabs of 6 by 4 by 0.12 give
                ' 5.76. This is the only detail formula without a subtraction.
                KL_ST = kl.Soluong_san * kl.Lx_san * kl.Ly_san * kl.H_san
                rowST.Add("")
                rowST.Add("SÀN" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.Soluong_san, 2) & "*" & ToStr(kl.Lx_san, 2) & "*" & ToStr(kl.Ly_san, 2) & "*" & ToStr(kl.H_san, 2) & If(kl.Count > 1, ")", "") & " = " & ToStr(KL_ST * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += KL_ST * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)

            '7-DT TRÁT CỘT
            row = New List(Of String)
            row.Add("7")
            row.Add("Diện tích trát cột")
            row.Add("m2")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Section 7 repeats the section 1 formula exactly, reusing the DTVC variable from
                ' section 2. Any change to the column formwork expression has to be copied here to
                ' keep the two in step.
                DTVC = kl.Soluong_cot / kl.Soluong_san * (kl.H_cot * 2 * (kl.X_cot + kl.Y_cot) - kl.Soluong_san * kl.H_san * 2 * (kl.X_cot + kl.Y_cot))
                rowST.Add("")
                rowST.Add("CỘT" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.Soluong_cot / kl.Soluong_san, 2) & "*(" & ToStr(kl.H_cot, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(kl.X_cot, 2) & "+" & ToStr(kl.Y_cot, 2) & ")-" & ToStr(kl.Soluong_san, 2) & "*" & ToStr(kl.H_san, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(kl.X_cot, 2) & "+" & ToStr(kl.Y_cot, 2) & "))" & If(kl.Count > 1, ")", "") & " = " & ToStr(DTVC * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += DTVC * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)

            '8-DT TRÁT DẦM
            row = New List(Of String)
            row.Add("8")
            row.Add("Diện tích trát dầm")
            row.Add("m2")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Section 8 repeats the section 2 beam formula term for term, so the two sections
                ' always report the same total.
                DTVC = kl.sl_dam_x * kl.L_dam_x * (kl.B_dam_x + 2 * kl.H_dam_x) + kl.sl_dam_y * kl.L_dam_y * (kl.B_dam_y + 2 * kl.H_dam_y) - kl.Soluong_cot * (kl.H_dam_y * 2 * (kl.X_cot + kl.Y_cot))
                rowST.Add("")
                rowST.Add("DẦM" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.sl_dam_x, 2) & "*" & ToStr(kl.L_dam_x, 2) & "*(" & ToStr(kl.B_dam_x, 2) & "+" & ToStr(2, 2) & "*" & ToStr(kl.H_dam_x, 2) & ")" & "+" & ToStr(kl.sl_dam_y, 2) & "*" & ToStr(kl.L_dam_y, 2) & "*(" & ToStr(kl.B_dam_y, 2) & "+" & ToStr(2, 2) & "*" & ToStr(kl.H_dam_y, 2) & ")-" & ToStr(kl.Soluong_cot, 2) & "*(" & ToStr(kl.H_dam_y, 2) & "*" & ToStr(2, 2) & "*(" & ToStr(kl.X_cot, 2) & "+" & ToStr(kl.Y_cot, 2) & "))" & If(kl.Count > 1, ")", "") & " = " & ToStr(DTVC * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += DTVC * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)

            '9 - DT TRÁT SÀN
            row = New List(Of String)
            row.Add("9")
            row.Add("Diện tích trát sàn")
            row.Add("m2")
            '
            subRows = New List(Of List(Of String))
            ST = 0
            For Each kl In listKL_CAT
                rowST = New List(Of String)
                ' Section 9 repeats the section 3 slab formula and reuses DTS. The same 43.04
                ' example applies, and the same edits must be kept in step.
                DTS = kl.Soluong_san * (kl.Lx_san * kl.Ly_san + 2 * kl.H_san * (kl.Lx_san + kl.Ly_san) - kl.Soluong_cot / kl.Soluong_san * kl.X_cot * kl.Y_cot - kl.sl_dam_x * kl.L_dam_x * kl.B_dam_x - kl.sl_dam_y * kl.L_dam_y * kl.B_dam_y)
                rowST.Add("")
                rowST.Add("SÀN" & listKL_CAT.IndexOf(kl) + 1 & ": " & If(kl.Count > 1, kl.Count & "*(", "") & ToStr(kl.Soluong_san, 2) & "*(" & ToStr(kl.Lx_san, 2) & "*" & ToStr(kl.Ly_san, 2) & "+" & ToStr(2, 2) & "*" & ToStr(kl.H_san, 2) & "*(" & ToStr(kl.Lx_san, 2) & "+" & ToStr(kl.Ly_san, 2) & ")-" & ToStr(kl.Soluong_cot / kl.Soluong_san, 2) & "*" & ToStr(kl.X_cot, 2) & "*" & ToStr(kl.Y_cot, 2) & "-" & ToStr(kl.sl_dam_x, 2) & "*" & ToStr(kl.L_dam_x, 2) & "*" & ToStr(kl.B_dam_x, 2) & "-" & ToStr(kl.sl_dam_y, 2) & "*" & ToStr(kl.L_dam_y, 2) & "*" & ToStr(kl.B_dam_y, 2) & ")" & If(kl.Count > 1, ")", "") & " = " & ToStr(DTS * kl.Count, 2))
                rowST.Add("")
                rowST.Add("")
                ST += DTS * kl.Count
                subRows.Add(rowST)
            Next
            '
            row.Add(ToStr(ST, 2))
            Data.Add(row)
            Data.AddRange(subRows)

            ' Commit closes the transaction after all reads; Data is complete at this point.
            tran.Commit()
        End Using
        '
        If Data.Count > 1 Then
            ' By this point Data always holds the header and nine section rows, so the grid is
            ' cleared and refilled whenever the method gets past the selection. Each row's four
            ' strings become one grid row, in the order built above.
            Data123.Rows.Clear()
            For Each row In Data
                Data123.Rows.Add(row.ToArray)
            Next
        End If
        '
        TabControl1.SelectedIndex = TabControl1.TabCount - 2
    End Sub

    ''' <summary>
    ''' Prompts for a distance, picked or typed in the drawing, and writes it to txt_Xcot. A cancel
    ''' returns with the box unchanged, and values of 0.001 or less are ignored. The number is
    ''' written with Double.ToString, so its decimal separator follows the current culture. The
    ''' other three handlers below work the same way, each filling its own text box.
    ''' </summary>
    Private Sub btn_Xcot_Click(sender As Object, e As EventArgs) Handles btn_Xcot.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim ppr2 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Bx")
        Dim pr2 As PromptDoubleResult
        pr2 = ed.GetDistance(ppr2)
        If pr2.Status <> PromptStatus.OK Then Return
        If pr2.Value > 0.001 Then
            txt_Xcot.Text = pr2.Value.ToString
        End If
    End Sub
    ''' <summary>
    ''' Same prompt-and-filter flow as the handler above, but the result goes to txt_X1cot.
    ''' </summary>
    Private Sub btn_X1cot_Click(sender As Object, e As EventArgs) Handles btn_X1cot.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim ppr2 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Mép trái")
        Dim pr2 As PromptDoubleResult
        pr2 = ed.GetDistance(ppr2)
        If pr2.Status <> PromptStatus.OK Then Return
        If pr2.Value > 0.001 Then
            txt_X1cot.Text = pr2.Value.ToString
        End If
    End Sub
    ''' <summary>
    ''' Same flow, with the result going to txt_Ycot.
    ''' </summary>
    Private Sub btn_Ycot_Click(sender As Object, e As EventArgs) Handles btn_Ycot.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim ppr2 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Hy")
        Dim pr2 As PromptDoubleResult
        pr2 = ed.GetDistance(ppr2)
        If pr2.Status <> PromptStatus.OK Then Return
        If pr2.Value > 0.001 Then
            txt_Ycot.Text = pr2.Value.ToString
        End If
    End Sub
    ''' <summary>
    ''' Same flow, with the result going to txt_Y1cot.
    ''' </summary>
    Private Sub btn_Y1cot_Click(sender As Object, e As EventArgs) Handles btn_Y1cot.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim ppr2 As New PromptDistanceOptions(vbLf & "Xác định khoảng cách Mép dưới")
        Dim pr2 As PromptDoubleResult
        pr2 = ed.GetDistance(ppr2)
        If pr2.Status <> PromptStatus.OK Then Return
        If pr2.Value > 0.001 Then
            txt_Y1cot.Text = pr2.Value.ToString
        End If
    End Sub
End Class
