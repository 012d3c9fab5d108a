Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module DocBangTongHopThep

    ''' <summary>
    ''' Lấy thông tin bảng tổng hợp thép của 1 cấu kiện (danh sách các thanh thép)
    ''' </summary>
    ''' <param name="ed">editor</param>
    ''' <param name="TenCK">Tên cấu kiện</param>
    Public Function DocBangTH(ByVal ed As Editor, ByVal TenCK As String) As CauKienInfor
        ' Returns Nothing only when the selection is cancelled or fails; otherwise the result
        ' always has a Steels list, empty if no matching block was picked.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ketqua As New CauKienInfor : ketqua.Steels = New List(Of SteelInfor)
        ketqua.TenCK = TenCK
        Dim acSSPrompt As PromptSelectionResult
        Dim Steels As List(Of SteelInfor)

        ' Chọn bảng thống kê (dựa vào tên block)
        ' Get the current database and start a transaction
        Dim acCurDb As Database

        ' Request for objects to be selected in the drawing area
        acSSPrompt = ed.GetSelection(New SelectionFilter({New TypedValue(DxfCode.Start, "*INSERT")}))

        ' If the prompt status is OK, objects were selected
        If acSSPrompt.Status <> PromptStatus.OK Then Return Nothing

        Steels = New List(Of SteelInfor)
        acCurDb = doc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim listname As New List(Of BlockReference)
            For Each so As SelectedObject In acSSPrompt.Value
                Dim block As BlockReference = TryCast(acTrans.GetObject(so.ObjectId, OpenMode.ForRead), BlockReference)
                If block Is Nothing Then Continue For
                Dim thth As String = block.RealName
                If thth.Any("th.") Then listname.Add(block)
            Next
            ' Negated Y sorts the tables top to bottom as placed in the drawing, so the bars keep
            ' the sheet's reading order.
            listname = listname.OrderBy(Function(x) -x.Position.Y).ToList
            For Each item In listname
                Dim SohieuThep As New SteelInfor(item, acTrans)
                ' The range sums below read DK and TL, so both must be filled here for every bar.
                SohieuThep.DK = SohieuThep.DuongKinh
                SohieuThep.TL = SohieuThep.TrongLuong
                ketqua.Steels.Add(SohieuThep)
            Next
            'In danh sach cac cau kien
            EDs.Princ(vbLf & "-------------------" & vbLf & "Danh sach cau kien: ", "")
            For Each item In ketqua.Steels
                EDs.Princ("CK: " & ketqua.TenCK & " " & item.SH & " " & item.DAI, "")
            Next
            EDs.Princ("Danh sach cau kien: " & vbLf & "-------------------" & vbLf, "")
            acTrans.Commit()
        End Using

        Return ketqua
    End Function


#Region "Cong thep"
    ''' <summary>
    ''' Tính thép <= D10
    ''' </summary>
    Public Function D10(ByVal Steels As List(Of SteelInfor)) As Double
        If Steels Is Nothing Then Return 0
        ' The 10.1 cut-off keeps D10 in this range: 10 is counted here, while 12 goes to D18.
        Return Steels.Where(Function(x) Maths.ToDouble(x.DK, 0) < 10.1).Sum(Function(x) Maths.ToDouble(x.TL, 0))
    End Function

    ''' <summary>
    ''' Tính thép D12 đến D18
    ''' </summary>
    Public Function D18(ByVal Steels As List(Of SteelInfor)) As Double
        If Steels Is Nothing Then Return 0
        ' Covers D12 to D18; 18 is below 18.1, so it stays here.
        Return Steels.Where(Function(x) Maths.ToDouble(x.DK, 0) > 10.1 AndAlso Maths.ToDouble(x.DK, 0) < 18.1).Sum(Function(x) Maths.ToDouble(x.TL, 0))
    End Function

    ''' <summary>
    ''' Tính thép > D18
    ''' </summary>
    Public Function D18p(ByVal Steels As List(Of SteelInfor)) As Double
        If Steels Is Nothing Then Return 0
        ' D18 itself is excluded; the first size counted here is above 18.1, such as D20.
        Return Steels.Where(Function(x) Maths.ToDouble(x.DK, 0) > 18.1).Sum(Function(x) Maths.ToDouble(x.TL, 0))
    End Function

#End Region

End Module
End Namespace
