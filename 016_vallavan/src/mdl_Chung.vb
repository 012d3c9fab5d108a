Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Tỷ lệ bản vẽ chung cho các lệnh vẽ giáo và ván khuôn: tỷ lệ lấy từ ô "Tỷ lệ bản vẽ" của palette Cài đặt giáo
''' (hoặc tỷ lệ cấu hình), kiểu dim SDIM theo tỷ lệ đó, chiều cao và kiểu chữ.
''' </summary>
Public Module mdl_Chung
    Public CURRENT_TLBV As Double = 25
    Public CURRENT_DIMSTYLE_ID As ObjectId = ObjectId.Null

    Public Sub SetupDrawingScale()
        Dim tl As Double = 0
        ' Without the WPF palettes (a host with no WPF) the configured scale is used.
        Try
            tl = PaletteScale()
        Catch ex As System.Exception
        End Try
        If tl <= 0 Then tl = mdl_setup_sxcad.sxc_TyLe1
        If tl <= 0 Then tl = 25
        CURRENT_TLBV = tl
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        mdl_setup_sxcad.Khoi_Tao_Dim_Style(CInt(tl))
        CURRENT_DIMSTYLE_ID = Tbls.Search(db, mdl_setup_sxcad.SYS_DIMSTYLE_SXC & CInt(tl), Tbls.TBType.DimStyle)
    End Sub

    ''' <summary>Ô "Tỷ lệ bản vẽ" của palette Cài đặt giáo, 0 khi palette chưa mở.</summary>
    Private Function PaletteScale() As Double
        Dim tl As Double = 0
        Dim pal = Mat_Bang_Dam.MyCommands._CaiDatGiaoWPF
        If pal IsNot Nothing AndAlso pal.tylebanve IsNot Nothing Then Double.TryParse(pal.tylebanve.Text, tl)
        Return tl
    End Function

    ''' <summary>Chữ 2.5 mm khi in theo tỷ lệ hiện tại.</summary>
    Public Function GetTextHeight() As Double
        Return 2.5 * CURRENT_TLBV
    End Function

    ''' <summary>Kiểu chữ STEXT nếu bản vẽ có, không thì kiểu chữ hiện hành.</summary>
    Public Function GetTextStyleId() As ObjectId
        Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim id = Tbls.Search(db, mdl_setup_sxcad.SYS_TEXTSTYLE_SXC, Tbls.TBType.TextStyle)
        Return If(id.IsNull, db.Textstyle, id)
    End Function
End Module
