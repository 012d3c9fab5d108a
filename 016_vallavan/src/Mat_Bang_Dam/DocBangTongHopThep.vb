' Reads steel summary tables that are drawn as block references, and groups the steel rows into
' CauKienInfor members. The user selects INSERT objects. Blocks whose real names pass the Any
' check against "th." become SteelInfor entries, with diameter and weight filled in. DocBangTH
' puts every selected steel under one given member name. DocBangTHs groups steels under
' "b.bangdauck" header blocks by vertical position and collects any leftovers into one unnamed
' member. D10, D18 and D18p then sum a member's steel weights by diameter band.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application
Namespace Mat_Bang_Dam
Module DocBangTongHopThep
    ''' <summary>
    ''' Doc don bang tong hop cua cac cau kien co cung ten.
    ''' </summary>
    Public Function DocBangTH(ed As Editor, TenCK As String) As CauKienInfor
        Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
        Dim CK As New CauKienInfor With {.TenCK = TenCK, .Steels = New List(Of SteelInfor)}
        ' Yêu cầu người dùng chọn các block trong bản vẽ
        Dim selectionResult As PromptSelectionResult =
            ed.GetSelection(
                New SelectionFilter(
                New TypedValue() {
                    New TypedValue(DxfCode.Start, "*INSERT")
                    }))
        ' A cancelled or failed selection returns Nothing, not an empty member, so callers must
        ' check for Nothing.
        If selectionResult.Status <> PromptStatus.OK Then Return Nothing
        ' Khai báo biến kiểm tra
        Dim Steels As New List(Of SteelInfor)
        Dim database As Database = doc.Database
        Dim t = database.TransactionManager.StartTransaction

        Using t
            ' Đọc được danh sách các block thép
            Dim dsth As New List(Of BlockReference)
            For Each result As SelectedObject In selectionResult.Value
                Dim bref As BlockReference = TryCast(t.GetObject(result.ObjectId, OpenMode.ForRead), BlockReference)
                If bref Is Nothing Then Continue For
                Dim name As String = bref.RealName
                If name.Any("th.") Then
                    dsth.Add(bref)
                End If
            Next


            'Kiem tra thep theo tung dam
            dsth = dsth.OrderBy(Function(x) -x.Position.Y).ToList
            For Each th As BlockReference In dsth
                Dim thep = New SteelInfor(th, t)
                ' DK and TL are stored from DuongKinh and TrongLuong so that the D10/D18/D18p band
                ' sums can read them later.
                thep.DK = thep.DuongKinh
                thep.TL = thep.TrongLuong
                CK.Steels.Add(thep)
            Next
            Princ(vbLf & "-------------------" & vbLf & "Danh sach cau kien: ", "")
            For Each th As SteelInfor In CK.Steels
                Princ("CK: " & CK.TenCK & " " & th.SH & " " & th.DAI, "")
            Next

            Princ("Danh sach cau kien: " & vbLf & "-------------------" & vbLf, "")
            'Xac nhan giao dich
            t.Commit()
        End Using
        Return CK
    End Function
    Public Function DocBangTHs(ed As Editor, TenCK As String) As List(Of CauKienInfor)
        Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
        Dim CKs As New List(Of CauKienInfor)
        ' Yêu cầu người dùng chọn các block trong bản vẽ
        Dim selectionResult As PromptSelectionResult =
            ed.GetSelection(
                New SelectionFilter(
                New TypedValue() {
                    New TypedValue(DxfCode.Start, "*INSERT")
                    }))
        ' As in DocBangTH, a cancelled selection yields Nothing rather than an empty list.
        If selectionResult.Status <> PromptStatus.OK Then Return Nothing
        ' Khai báo biến kiểm tra
        Dim Steels As New List(Of SteelInfor)
        Dim database As Database = doc.Database
        Dim t = database.TransactionManager.StartTransaction

        Using t
            ' Đọc được danh sách các block
            Dim dstt As New List(Of BlockReference)
            Dim dsth As New List(Of BlockReference)
            Dim dsthavb As New List(Of BlockReference)
            'bo sung block nhom cau kien vao nhan dien tu ban ve
            For Each result As SelectedObject In selectionResult.Value
                Dim bref As BlockReference = TryCast(t.GetObject(result.ObjectId, OpenMode.ForRead), BlockReference)
                If bref Is Nothing Then Continue For
                Dim name As String = bref.RealName
                If name.Any("b.bangdauck") Then
                    dstt.Add(bref)
                End If

                If name.Any("th.") Then
                    dsth.Add(bref)
                End If
            Next

            ' Both lists are sorted top-down, so members come out in header order and steels
            ' within a member follow table order.
            dsth = dsth.OrderBy(Function(x) -x.Position.Y).ToList
            dstt = dstt.OrderBy(Function(x) -x.Position.Y).ToList
            For Each btt As BlockReference In dstt
                Dim CK As New CauKienInfor With {
                    .TenCK = btt.Attribute("TENCK", Nothing),
                    .Steels = New List(Of SteelInfor)}

                'Kiem tra thep theo tung dam
                For Each th As BlockReference In dsth.Where(Function(x) Maths.Inside(x.Bounds.Value.Center.Y, btt.Bounds.Value.MinPoint.Y, btt.Bounds.Value.MaxPoint.Y))
                    ' Records which steels were matched, so the leftovers can be found after every
                    ' header has been processed.
                    dsthavb.Add(th)
                    Dim thep = New SteelInfor(th, t)

                    thep.DK = thep.DuongKinh()
                    thep.TL = thep.TrongLuong()
                    CK.Steels.Add(thep)
                Next
                CKs.Add(CK)
            Next

            'CONG THEM THEP KHONG CO BLOCK NHOM CAU KIEN theo y
            Dim thepkhongcoblk As List(Of BlockReference) = dsth.Except(dsthavb).ToList
            If thepkhongcoblk.Any Then
                Dim CK As New CauKienInfor With {
                    .TenCK = "Không ten",
                    .Steels = New List(Of SteelInfor)
                    }

                'Kiem tra thep theo tung dam
                For Each th As BlockReference In thepkhongcoblk
                    Dim thep = New SteelInfor(th, t)

                    thep.DK = thep.DuongKinh()
                    thep.TL = thep.TrongLuong()
                    CK.Steels.Add(thep)
                Next
                CKs.Add(CK)
            End If


            Princ(vbLf & "-------------------" & vbLf & "Danh sach cau kien: ", "")
            Princ("Danh sach cau kien: " & vbLf & "-------------------" & vbLf, "")
            'Xac nhan giao dich
            t.Commit()
        End Using
        Return CKs
    End Function

    Public Function D10(Steels As List(Of SteelInfor)) As Double
        If Steels Is Nothing Then Return 0

        ' Steels up to 10.1 go in this band, so a DK of 10 counts here and a DK of 12 does not.
        Return Steels.Where(Function(x) x.DK.ToDouble(0) < 10.1).Sum(Function(x) x.TL.ToDouble(0))
    End Function

    Public Function D18(Steels As List(Of SteelInfor)) As Double
        If Steels Is Nothing Then Return 0

        ' This is the middle band, strictly between 10.1 and 18.1. For example, a DK of 12 or 18
        ' falls here.
        Return Steels.Where(Function(x) x.DK.ToDouble(0) > 10.1 AndAlso x.DK.ToDouble(0) < 18.1).Sum(Function(x) x.TL.ToDouble(0))
    End Function

    Public Function D18p(Steels As List(Of SteelInfor)) As Double
        If Steels Is Nothing Then Return 0

        ' Only steels above 18.1 are summed, for example a DK of 20 or 25.
        Return Steels.Where(Function(x) x.DK.ToDouble(0) > 18.1).Sum(Function(x) x.TL.ToDouble(0))
    End Function
End Module
End Namespace
