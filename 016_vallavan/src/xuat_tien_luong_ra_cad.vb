Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Draws the quantity (tiên lượng) tables of XTL1_VALLAVAN's "Xuất ra AutoCAD" output and of TLMD_SXCAD: one row a
''' work item, with its explanation (the formula with its result) and its quantity, top-left corner
''' at the picked point, through the project's table drawing (GetInsertTables.CreateTable).
''' </summary>
Module xuat_tien_luong_ra_cad

    Const TIEU_DE As String = "BẢNG TIÊN LƯỢNG DỰ TOÁN "

    ''' <summary>
    ''' Strip footing: lean concrete (formula, value), five formworks and their total, the steel mass
    ''' (value, shown twice), five concretes and their total, in the order of the TL_MB workbook.
    ''' loai is the caller's table kind (11).
    ''' </summary>
    Public Sub EX_DT_TL_MB1(x As Double, y As Double, loai As Integer, ten As String,
                            btLot As String, klBtLot As String,
                            vkLot As String, vkDe As String, vkCanh As String, vkCo As String, vkGiang As String, klVanKhuon As String,
                            klThep As String, dgThep As String,
                            btDe As String, btCanh As String, btDam As String, btCo As String, btGiang As String, klBeTong As String)
        Dim hang As New List(Of String()) From {New String() {"1. Bê tông lót móng đá 4x6 mác ...# (m3)", btLot, klBtLot}}
        Nhom(hang, "2. Ván khuôn móng băng (m2)", klVanKhuon, "- Ván khuôn ", {"lót", "đế móng", "cánh móng", "cổ cột", "giằng móng"},
             {vkLot, vkDe, vkCanh, vkCo, vkGiang})
        hang.Add({"3. Sản xuất và lắp dựng cốt thép móng băng (kg)", dgThep, klThep})
        Nhom(hang, "4. Bê tông móng băng đá 1x2 mác ...# (m3)", klBeTong, "- Bê tông ", {"đế móng", "cánh móng", "dầm móng", "cổ cột móng", "giằng móng"},
             {btDe, btCanh, btDam, btCo, btGiang})
        VeBang(x, y, TIEU_DE & ten, hang)
    End Sub

    ''' <summary>
    ''' Single footing (TLMD_SXCAD, one table a footing type): excavation, formwork of base and neck
    ''' and their total, the steel mass, concrete of base, slope and neck and their total. loai is the
    ''' caller's table kind (3).
    ''' </summary>
    Public Sub EX_DT_MDON(x As Double, y As Double, loai As Integer, ten As String, daoDat As String, klDaoDat As String,
                          vkDe As String, vkCo As String, klVanKhuon As String, dgThep As String, klThep As String,
                          btDe As String, btVat As String, btCo As String, klBeTong As String)
        Dim hang As New List(Of String()) From {New String() {"1. Đào đất hố móng (m3)", daoDat, klDaoDat}}
        Nhom(hang, "2. Ván khuôn móng (m2)", klVanKhuon, "- Ván khuôn ", {"đế móng", "cổ móng"}, {vkDe, vkCo})
        hang.Add({"3. Sản xuất và lắp dựng cốt thép móng (kg)", dgThep, klThep})
        Nhom(hang, "4. Bê tông móng đá 1x2 mác ...# (m3)", klBeTong, "- Bê tông ", {"đế móng", "vát móng", "cổ móng"}, {btDe, btVat, btCo})
        VeBang(x, y, TIEU_DE & ten, hang)
    End Sub

    ''' <summary>
    ''' Structural plan: formwork of column, beam and slab and their total, concrete of column, beam
    ''' and slab and their total. tenKhoi is the template block the caller copies first (KhoiTao); the
    ''' table is drawn whole here.
    ''' </summary>
    Public Sub EX_DT_TL_MBKC(x As Double, y As Double, tenKhoi As String, vkCot As String, vkDam As String, vkSan As String, klVanKhuon As String,
                             btCot As String, btDam As String, btSan As String, klBeTong As String)
        Dim hang As New List(Of String())
        Nhom(hang, "1. Ván khuôn cột, dầm, sàn (m2)", klVanKhuon, "- Ván khuôn ", {"cột", "dầm", "sàn"}, {vkCot, vkDam, vkSan})
        Nhom(hang, "2. Bê tông cột, dầm, sàn đá 1x2 mác ...# (m3)", klBeTong, "- Bê tông ", {"cột", "dầm", "sàn"}, {btCot, btDam, btSan})
        VeBang(x, y, TIEU_DE & "CỘT, DẦM, SÀN", hang)
    End Sub

    ''' <summary>A group row with its total, then one row a part with its formula.</summary>
    Private Sub Nhom(hang As List(Of String()), ten As String, tong As String, tienTo As String, phan As String(), dienGiai As String())
        hang.Add({ten, "", tong})
        For k = 0 To phan.Length - 1
            hang.Add({tienTo & phan(k), dienGiai(k), ""})
        Next
    End Sub

    Private Sub VeBang(x As Double, y As Double, tieuDe As String, hang As List(Of String()))
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim dbs = GetInsertTables.CreateTable(New Point3d(x, y, 0), String.Join(vbLf, hang.Select(Function(h) String.Join(vbTab, h))),
                                              "Nội dung công việc" & vbTab & "Diễn giải" & vbTab & "Khối lượng", tieuDe, "", False)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            For Each ent As Entity In dbs
                btr.AppendEntity(ent)
                tr.AddNewlyCreatedDBObject(ent, True)
            Next
            tr.Commit()
        End Using
    End Sub

End Module
