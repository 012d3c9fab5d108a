' Renumbers tagged rebar curves picked by the user, redraws their notes and returns a bill of
' steel grouped by structural component. Xuat_Thong_ke_thep_da_gan reads each curve into a
' SteelInfor and walks the curves top to bottom, then left to right. It gives each new bar shape
' the next mark and writes it back to the entity. Bars matching a shape already in the same
' component are merged into it. GetInteger builds zero-padded keys that order the component names
' and the marks.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Tao_Thep

Namespace Shop_Thep_Dam
Module DatLaiSoHIeuThepMdl
    Public Function Xuat_Thong_ke_thep_da_gan() As List(Of CauKienInfor)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim sSel = ed.GetSelection(New SelectionFilter({
                                           New TypedValue(0, "*LINE"),
                                           New TypedValue(-3),
                                           New TypedValue(1001, "MIVELIA.VHH.TTH")
                                           }))
        Dim MadoCao As Double = -1
        ' MadoCao stays -1 unless the settings window exists and its height box holds a value
        ' above 1; it is then passed to every TaoGhiChu call below.
        If sxBasic.VbLanguageExts.IsNN(MyCommands._ShopThepSettingsWPF) AndAlso Tao_Thep.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tbChieuCaoText.Text) > 1 Then MadoCao = Tao_Thep.Maths.CDouble(MyCommands._ShopThepSettingsWPF.tbChieuCaoText.Text, 100)
        Dim lst As New List(Of CauKienInfor)
        ' Cancelling the selection returns an empty list before any transaction opens.
        If sSel.Status <> PromptStatus.OK Then Return lst
        Dim db As Database = doc.Database
        ' Existing note objects are collected once, outside the loop, so each XoaGhiChu call below
        ' can look up the notes of one bar.
        Dim IDs = EDs.SelectAll(Curs.Editor, New Object() {0, "Circle,TEXT,DIM*", 8, SteelItemExts.LA_DIM() & "," & SteelItemExts.LA_TEXT() & "," & mdl_setup_sxcad.LA_KHAC(), -3, 1001, "MIVELIA.TTH.NOTE"})
        Using tr = db.TransactionManager.StartTransaction()
            Dim curSpace As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim colTexts = New DBObjectCollection
            Dim selCurves As New List(Of Curve)
            Dim selSteels As New List(Of SteelInfor)
            For Each dr As SelectedObject In sSel.Value
                Dim curve As Entity = TryCast(tr.GetObject(dr.ObjectId, OpenMode.ForWrite), Entity)
                If curve Is Nothing OrElse curve.GetXDataForApplication("MIVELIA.VHH.TTH") Is Nothing Then Continue For
                Dim _st = SteelInfor.ReadFrom(curve)
                ' Curves without a mark are skipped; missing quantities default to SL1 = "1" and
                ' SLA = SL1, so later sums and divisions have numbers to work on.
                If _st.SH Is Nothing OrElse _st.SH = "" Then Continue For
                If String.IsNullOrEmpty(_st.SL1) Then _st.SL1 = "1"
                If String.IsNullOrEmpty(_st.SLA) Then _st.SLA = _st.SL1
                selSteels.Add(_st)
            Next
            Dim sh = "1"
            ' The ordering reads the drawing like a page: a higher top edge comes first, and on
            ' equal height the leftmost bar comes first.
            For Each _st In selSteels.OrderBy(Function(x) -x.Entity.Bounds.Value.MaxPoint.Y).ThenBy(Function(x) x.Entity.Bounds.Value.MaxPoint.X)
                _st.SH = sh
                _st.DAI = SteelInfor.Round(SteelInfor.Hieu_Chinh_Chieu_Daitk(_st.DAI.ToDouble, _st.DK.ToDouble).ToString, 10)
                _st.L1 = SteelInfor.Round(_st.L1.ToDouble, 10)
                _st.L2 = SteelInfor.Round(_st.L2.ToDouble, 10)
                _st.L3 = SteelInfor.Round(_st.L3.ToDouble, 10)
                ' The fresh mark and the rounded lengths are saved to the entity before any merge,
                ' and the old notes are deleted before new ones are drawn.
                _st.SaveTo(_st.Entity)
                If _st.CauKien Is Nothing OrElse _st.CauKien = "" Then _st.CauKien = "Không tên"
                Dim ct = lst.FirstOrDefault(Function(x) x.TenCK = _st.CauKien)
                selSteels.Add(_st)
                SteelItemExts.XoaGhiChu(_st.Entity.ObjectId, tr, curSpace, IDs)
                If ct Is Nothing Then
                    ' SoluongCK is SLA divided by SL1, for example SLA "6" and SL1 "2" give "3";
                    ' an SL1 of zero gives "1" instead.
                    ct = New CauKienInfor With {.TenCK = _st.CauKien, .SoluongCK = If(Tao_Thep.Maths.ToInt(_st.SL1) = 0, "1", (Tao_Thep.Maths.ToInt(_st.SLA) / Tao_Thep.Maths.ToInt(_st.SL1)).ToString), .Steels = New List(Of SteelInfor)}
                    lst.Add(ct)
                End If
                ' Two bars count as the same shape when their diameter, cut length and every
                ' segment and bend value agree within the tolerances given; the search covers only
                ' the current component.
                Dim _thep = ct.Steels.FirstOrDefault(Function(x) Maths.Eq(x.DK.ToDouble, _st.DK.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.DAI.ToDouble, _st.DAI.ToDouble, 0.01) AndAlso
                                                         Maths.Eq(x.L1.ToDouble, _st.L1.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.L2.ToDouble, _st.L2.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.L3.ToDouble, _st.L3.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.L4.ToDouble, _st.L4.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.L5.ToDouble, _st.L5.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.L6.ToDouble, _st.L6.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.L7.ToDouble, _st.L7.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.D.ToDouble, _st.D.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.H.ToDouble, _st.H.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.R.ToDouble, _st.R.ToDouble, 0.1) AndAlso
                                                         Maths.Eq(x.M.ToDouble, _st.M.ToDouble, 0.1))
                ' Only a new shape takes the current mark and moves the counter on, so marks
                ' continue across components. A match adds its quantities to the existing bar and
                ' reuses its mark.
                If _thep Is Nothing Then
                    ct.Steels.Add(_st)
                    sh = Maths.Increase(sh, 1)
                Else ''Gôp số thép
                    _thep.SL1 = (Tao_Thep.Maths.ToInt(_thep.SL1, 1) + Tao_Thep.Maths.ToInt(_st.SL1, 1)).ToString
                    _thep.SLA = (Tao_Thep.Maths.ToInt(_thep.SLA, 1) + Tao_Thep.Maths.ToInt(_st.SLA, 1)).ToString
                    _st.SH = _thep.SH
                End If
                Dim c = TryCast(_st.Entity, Curve)
                ' The note is drawn from _st after any merge, so it shows the shared mark.
                SteelItemExts.TaoGhiChu(_st.ToMBDSteelInfor, {c}.ToList, tr, curSpace, True, Nothing, False, MadoCao)
            Next

            tr.Commit()
        End Using
        ' Integer component names are padded to three digits, so "2" becomes "002" and sorts
        ' before "10" ("010"); other names sort as plain strings.
        lst = lst.OrderBy(Function(x) If(Maths.IsInteger(x.TenCK), CInt(x.TenCK).ToString("000"), x.TenCK)).ToList
        For Each ct In lst
            ' Each mark becomes a key of three padded segments: "1.2" gives "001002000" and "12"
            ' gives "012012012".
            ct.Steels = ct.Steels.OrderBy(Function(x) GetInteger(x.SH) & GetInteger(x.SH, 1) & GetInteger(x.SH, 2)).ToList
            For Each ss In ct.Steels
                Dim str = GetInteger(ss.SH) & GetInteger(ss.SH, 1) & GetInteger(ss.SH, 2)
                Debug.Print(str)
            Next
        Next
        Dim ed1 As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed1.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
        Return lst
    End Function
    ''' <summary>
    ''' Returns segment ind of a dot-separated mark, zero-padded to three digits when it is an
    ''' integer. A mark with no dot, or an empty one, is used whole for every ind. A missing segment
    ''' gives "000" and a non-integer segment is returned unchanged.
    ''' </summary>
    Public Function GetInteger(str As String, Optional ind As Integer = 0) As String
        If String.IsNullOrEmpty(str) OrElse Not str.Contains(".") Then Return If(Maths.IsInteger(str), Tao_Thep.Maths.CInt(str).ToString("000"), str)
        Dim a = str.Split(".")
        Return If(a.Count > ind, If(Maths.IsInteger(a(ind)), Tao_Thep.Maths.CInt(a(ind)).ToString("000"), a(ind)), "000")
    End Function
End Module

End Namespace
'http://docs.autodesk.com/ACD/2010/ENU/filesMAP/WS1a9193826455f5ff3ae11b1f2bdbea127e7-3fc5.htm
'http://docs.autodesk.com/ACD/2012/CHS/filesDEV/WS73099cc142f4875537ae8611068e06ccef-7efd.htm
