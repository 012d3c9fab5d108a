' Builds a one-dimensional slab cross-section model in module-level arrays from lines picked in
' AutoCAD, edits it through a preview picture and data grids, and then draws it. Picked lines are
' read only by their start points and can be split into axis and border groups through the section
' layer table. Border coordinates are then turned into spans and supports: spans use indices
' 1..Data_Section_Span_Num, supports use 0..Data_Section_Span_Num, and support i lies between span
' i and span i+1. Default bars and per-support bar continuity come from span levels and bar data.
' Draw_Section_SAN runs the AutoCAD drawing steps in a fixed order and stops early whenever
' SYS_GET_OUT_SAN is raised.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.COMPLETEMethodOptions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports sxCAD_NET10
Imports Excel = Microsoft.Office.Interop.Excel
Partial Module mdlVeSan
    '------------------------------------------------------------
    '----------------------------------------------------------
    '---------------------------------------------------------------
    'trong form sandialog
    '-----------------------------------------------------------------
    ' ---------------------------------------------------------------------------------------------------------------
    ' ---------------------------------------------------------------------------------------------------------------
    ' ---------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------
    '-----------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'Này là những biến để vẽ phác thảo sàn:
    '--------------------Này là biến chọn đối tượng trên mặt bằng và sơ đồ
    '--------------------------Vẽ mặt cắt ngang AutoCAD
    '--------------------------Chọn đối tượng trên mặt bằng
    '------------------------------------------
    '-----------------------------------Phần vẽ section-----------------------------------------


    Function Return_Section_Cac_Diem_Tu_Tap_Hop_Line_Duoc_Chon() As ArrayList
        ' Returns the start point of each selected LINE. On cancel, or when no selection set comes
        ' back, it raises SYS_GET_OUT_SAN and returns an empty list, so callers must test that
        ' flag before using the result.
        Return_Section_Cac_Diem_Tu_Tap_Hop_Line_Duoc_Chon = New ArrayList
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim tvs2(0) As TypedValue
        ' Filtering on the DXF entity type means only LINE entities can be selected, so the cast
        ' to Line below holds for each selected object.
        tvs2.SetValue(New TypedValue(DxfCode.Start, "LINE"), 0)
        Dim es As SelectionFilter = New SelectionFilter(tvs2)
        Dim obj_sel As PromptSelectionResult = ed.GetSelection(es)
        If obj_sel.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_SAN = True
            Exit Function
        End If
        Dim select_set As SelectionSet = obj_sel.Value
        If select_set Is Nothing Then
            SYS_GET_OUT_SAN = True
            Exit Function
        End If
        Dim objADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dbAuto As Database = objADoc.Database
        '*********************
        Using transAction As Transaction = dbAuto.TransactionManager.StartTransaction
            For Each objectSel As SelectedObject In select_set
                If Not IsDBNull(objectSel) Then
                    Dim objectAD As Entity = transAction.GetObject(objectSel.ObjectId, OpenMode.ForWrite)
                    Dim Line1 As Line = objectAD
                    ' Only the start point is kept, so each picked line stands for one coordinate
                    ' of the section and its end point is ignored.
                    Return_Section_Cac_Diem_Tu_Tap_Hop_Line_Duoc_Chon.Add(Line1.StartPoint)
                End If
            Next
            transAction.Commit()
        End Using ' dispose of the transaction
        '*************
    End Function
    '-----------------Nhóm các điểm từ propmtselect
    Sub Section_Phan_Nhom_Diem_Tu_Tap_Hop_Chon_Theo_Layer(ByRef P_Array_Axis As ArrayList, ByRef P_Array_Border As ArrayList)
        ' Both lists are cleared first, so on cancel the caller gets empty lists together with
        ' SYS_GET_OUT_SAN.
        P_Array_Axis.Clear()
        P_Array_Border.Clear()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim tvs2(0) As TypedValue
        tvs2.SetValue(New TypedValue(DxfCode.Start, "LINE"), 0)
        Dim es As SelectionFilter = New SelectionFilter(tvs2)
        Dim obj_sel As PromptSelectionResult = ed.GetSelection(es)
        If obj_sel.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_SAN = True
            Exit Sub
        End If
        Dim select_set As SelectionSet = obj_sel.Value
        If select_set Is Nothing Then
            SYS_GET_OUT_SAN = True
            Exit Sub
        End If
        Dim objADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dbAuto As Database = objADoc.Database
        '*********************
        Using transAction As Transaction = dbAuto.TransactionManager.StartTransaction
            For Each objectSel As SelectedObject In select_set
                If Not IsDBNull(objectSel) Then
                    Dim objectAD As Entity = transAction.GetObject(objectSel.ObjectId, OpenMode.ForWrite)
                    Dim Line1 As Line = objectAD
                    ' The two layer tests are separate, not Else: a layer listed with type 1 and
                    ' with type 2 adds the point to both lists, and a layer in neither list is
                    ' dropped.
                    If Check_Layer_is_Axis(Line1.Layer) Then
                        P_Array_Axis.Add(Line1.StartPoint)
                    End If
                    If Check_Layer_is_Border(Line1.Layer) Then
                        P_Array_Border.Add(Line1.StartPoint)
                    End If
                End If
            Next
            transAction.Commit()
        End Using ' dispose of the transaction
        '*************
    End Sub
    ''' <summary>
    ''' Scans the 1-based section layer table, where type 1 marks axis layers. The stored label is
    ''' trimmed but the entity's layer name is not, and And evaluates both conditions on every row.
    ''' </summary>
    Function Check_Layer_is_Axis(ByVal tLayer As String) As Boolean
        For I As Integer = 1 To Data_Section_Layer_Num
            If tLayer = Data_Section_Layer_List(I).A_Label.Trim And Data_Section_Layer_List(I).B_Type_ID = 1 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same scan as Check_Layer_is_Axis, but type 2 marks border layers.
    ''' </summary>
    Function Check_Layer_is_Border(ByVal tLayer As String) As Boolean
        For I As Integer = 1 To Data_Section_Layer_Num
            If tLayer = Data_Section_Layer_List(I).A_Label.Trim And Data_Section_Layer_List(I).B_Type_ID = 2 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Left face of a support. An independent support has zero width and returns its own
    ''' coordinate. A wide support returns its centre minus half its width, e.g. A_Toa_Do 3000 and
    ''' C_B 220 give 2890. With no declared return type, the result is an Object.
    ''' </summary>
    Function Return_Section_Support_Left(ByVal Sup_ID As Integer)
        If Data_Section_Support_List(Sup_ID).B_Kieu_Goi_Doc_Lap Then
            Return Data_Section_Support_List(Sup_ID).A_Toa_Do
        Else
            Return Data_Section_Support_List(Sup_ID).A_Toa_Do - Data_Section_Support_List(Sup_ID).C_B / 2
        End If
    End Function
    ''' <summary>
    ''' Right face of a support, mirroring Return_Section_Support_Left: centre 3000 and width 220
    ''' give 3110, while an independent support gives its own coordinate.
    ''' </summary>
    Function Return_Section_Support_Right(ByVal Sup_ID As Integer)
        If Data_Section_Support_List(Sup_ID).B_Kieu_Goi_Doc_Lap Then
            Return Data_Section_Support_List(Sup_ID).A_Toa_Do
        Else
            Return Data_Section_Support_List(Sup_ID).A_Toa_Do + Data_Section_Support_List(Sup_ID).C_B / 2
        End If
    End Function
    ''' <summary>
    ''' Rebuilds spans and supports from the ordered border list. An independent border is a
    ''' single-line support. Other borders come in pairs, the near and far faces of a wide support:
    ''' the near face ends the current span, and the far face sets the support centre and width.
    ''' Example with borders 0 (independent), 2900, 3100 and 6000 (independent): support 0 is at 0,
    ''' border 2900 ends span 1, border 3100 gives support 1 centred at 3000, and the end step adds
    ''' span 2 with support 2 at 6000.
    ''' </summary>
    Sub Section_Xac_Dinh_Nhip_San()
        '-----------------------Dựa  trên tọa độ của Border để xác định tọa độ của Support và nhịp sàn
        'Xác định giá trị gối đỡ đối với:Gối biên độc lập hoặc gối cột đầu tiên???? Làm sao để có giá trị của cột
        Dim ptNang_Luong_Goi_Bien As Boolean 'Xác định gối đầu tuôi là gối biên độc lập
        ' The flag is True when the scan has just finished a support, so the next paired border is
        ' a near face. It is False between the two faces of a wide support.
        ptNang_Luong_Goi_Bien = Data_Section_Border_List(1).B_Loai_Bien_Doc_Lap  '=True Là gối biên độc lập
        'Khởi tạo lại biến đếm nhịp và Tương tác nhịp với gối trong quá trình xác định tọa độ nhịp 
        Data_Section_Span_Num = 0
        'Xác định gối biên điều kiện nhịp 1 là gối biên
        If ptNang_Luong_Goi_Bien Then
            ' An independent first border becomes end support 0 directly. Otherwise support 0 is
            ' filled when the far face of the first pair is reached, because Span_Num is still 0
            ' at that point.
            Data_Section_Support_List(0).A_Toa_Do = Data_Section_Border_List(1).A_Toa_Do
            Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = True
        Else
        End If
        ' Only borders 2..Num-1 are scanned here, since the last border always closes the final
        ' span and is handled after the loop.
        For I = 2 To Data_Section_Border_Num - 1
            If Data_Section_Border_List(I).B_Loai_Bien_Doc_Lap Then
                Data_Section_Span_Num = Data_Section_Span_Num + 1
                ' Both arrays are resized to the same upper bound, which keeps one more support
                ' than spans (supports 0..Span_Num).
                ReDim Preserve Data_Section_Span_List(Data_Section_Span_Num)
                ReDim Preserve Data_Section_Support_List(Data_Section_Span_Num)

                ' The default thickness is taken from the form text through Val, so non-numeric
                ' text gives 0. B_Dy is reset to 0 so that every new span starts at the same top
                ' level.
                Data_Section_Span_List(Data_Section_Span_Num).A_GEO.A_Thick = Val(frmDrawSection1.txtGEO_Chieu_Day_San_Mac_Dinh.Text)
                Data_Section_Span_List(Data_Section_Span_Num).A_GEO.B_Dy = 0
                '=================================Xác định nhịp đầu tiên là gối ở dưới===========================
                'Gối
                Data_Section_Support_List(Data_Section_Span_Num).A_Toa_Do = Data_Section_Border_List(I).A_Toa_Do
                Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = True
                ptNang_Luong_Goi_Bien = True
            Else
                If ptNang_Luong_Goi_Bien Then
                    ' A paired border found right after a support is a near face: it closes the
                    ' span here, and the support for this span index is written when the far face
                    ' arrives.
                    Data_Section_Span_Num = Data_Section_Span_Num + 1
                    ReDim Preserve Data_Section_Span_List(Data_Section_Span_Num)
                    ReDim Preserve Data_Section_Support_List(Data_Section_Span_Num)
                    Data_Section_Span_List(Data_Section_Span_Num).A_GEO.A_Thick = Val(frmDrawSection1.txtGEO_Chieu_Day_San_Mac_Dinh.Text)
                    Data_Section_Span_List(Data_Section_Span_Num).A_GEO.B_Dy = 0
                    ptNang_Luong_Goi_Bien = False
                Else
                    'Tìm gối và giá trị bề rộng gối
                    Data_Section_Support_List(Data_Section_Span_Num).A_Toa_Do = (Data_Section_Border_List(I).A_Toa_Do + Data_Section_Border_List(I - 1).A_Toa_Do) / 2
                    ' At the far face, the support centre is the midpoint of this border and the
                    ' previous one, e.g. (2900 + 3100) / 2 = 3000, and its width comes from
                    ' Return_Section_Border_Nhip(I).
                    Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False
                    Data_Section_Support_List(Data_Section_Span_Num).C_B = Return_Section_Border_Nhip(I)
                    ptNang_Luong_Goi_Bien = True
                End If
            End If
        Next
        '------------------Cuối cùng xác định nhịp sàn
        If ptNang_Luong_Goi_Bien Then
            ' If the last support was completed, the final border is an independent end support
            ' for a new last span. Otherwise it is the far face of a wide end support and is
            ' handled in the Else branch.
            Data_Section_Span_Num = Data_Section_Span_Num + 1
            ReDim Preserve Data_Section_Span_List(Data_Section_Span_Num)
            ReDim Preserve Data_Section_Support_List(Data_Section_Span_Num)

            Data_Section_Span_List(Data_Section_Span_Num).A_GEO.A_Thick = Val(frmDrawSection1.txtGEO_Chieu_Day_San_Mac_Dinh.Text)
            Data_Section_Span_List(Data_Section_Span_Num).A_GEO.B_Dy = 0
            '=================================Xác định nhịp đầu tiên là gối ở dưới===========================
            'Gối
            Data_Section_Support_List(Data_Section_Span_Num).A_Toa_Do = Data_Section_Border_List(Data_Section_Border_Num).A_Toa_Do
            Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = True
        Else
            'Tìm gối và giá trị bề rộng gối
            Data_Section_Support_List(Data_Section_Span_Num).A_Toa_Do = (Data_Section_Border_List(Data_Section_Border_Num).A_Toa_Do + Data_Section_Border_List(Data_Section_Border_Num - 1).A_Toa_Do) / 2
            Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False
            Data_Section_Support_List(Data_Section_Span_Num).C_B = Return_Section_Border_Nhip(Data_Section_Border_Num)
        End If

    End Sub
    ''' <summary>
    ''' X is a picture coordinate, so each model coordinate goes through GRAPHIC_Doi_Toa_Do_X before
    ''' it is compared. On tab 1, axes are tested before borders within SYS_GRAPHIC_Select_Delta,
    ''' and the first hit wins. Exit Select then jumps straight to the redraw. Grid rows are 0-based
    ''' while the lists are 1-based, hence I - 1.
    ''' </summary>
    Sub Section_Model_Pic_Click(ByVal X As Decimal)
        '-----------------------------------
        Select Case SYS_FORM_SECTION_PAR_TAB
            Case 1 '===========================Này là chọn đối tượng trên mặt bằng lưới tọa độ =============
                '1: Axis 2:Border 3:Span 4:Support  để chọn line trên mặt bằng lưới tọa độ
                For I As Integer = 1 To Data_Section_Axis_Num  '   SYS_GRAPHIC_Select_Object_ID
                    Dim X1 As Decimal = Data_Section_Axis_List(I).A_Toa_Do
                    X1 = GRAPHIC_Doi_Toa_Do_X(X1)
                    If Math.Abs(X1 - X) <= SYS_GRAPHIC_Select_Delta Then
                        SYS_GRAPHIC_Select_Mode_ID = 1
                        SYS_GRAPHIC_Select_Object_ID = I
                        frmDrawSection1.dataGEO_Axis(0, I - 1).Selected = True
                        Exit Select
                    End If
                Next
                For I As Integer = 1 To Data_Section_Border_Num
                    Dim X1 As Decimal = Data_Section_Border_List(I).A_Toa_Do
                    X1 = GRAPHIC_Doi_Toa_Do_X(X1)
                    If Math.Abs(X1 - X) <= SYS_GRAPHIC_Select_Delta Then
                        SYS_GRAPHIC_Select_Mode_ID = 2
                        SYS_GRAPHIC_Select_Object_ID = I
                        frmDrawSection1.dataGEO_Border(0, I - 1).Selected = True
                        Exit Select
                    End If
                Next
                ' If no axis or border lies near X, the span containing X is selected instead.
                Section_Model_Seclect_Span_by_X(X)
                Exit Select
            Case 2 ' =============Này là chọn đối tượng trên sàn
                ' On tab 2, supports 0..Span_Num are hit-tested over the half-open range from left
                ' face to right face. An independent support has zero width and can never pass
                ' this test, so such clicks fall through to span selection.
                For I = 0 To Data_Section_Span_Num
                    Dim X1 As Decimal = Return_Section_Support_Left(I)
                    Dim X2 As Decimal = Return_Section_Support_Right(I)
                    X1 = GRAPHIC_Doi_Toa_Do_X(X1)
                    X2 = GRAPHIC_Doi_Toa_Do_X(X2)
                    If X1 <= X And X < X2 Then
                        SYS_GRAPHIC_Select_Mode_ID = 4
                        SYS_GRAPHIC_Select_Object_ID = I
                        Exit Select
                    End If
                Next
                Section_Model_Seclect_Span_by_X(X)
                Exit Select
        End Select
        '====================================Vẽ lại đối tượng đã được chọn==============================
        GRAPHIC_Draw_Model_SAN()
    End Sub
    ''' <summary>
    ''' Does nothing when there are no spans. The two end tests handle clicks beyond the outer
    ''' supports, and the loop then settles interior clicks.
    ''' </summary>
    Sub Section_Model_Seclect_Span_by_X(ByVal X As Decimal)
        If Data_Section_Span_Num = 0 Then Exit Sub
        ' X left of the first support's right face picks span 1. X at or right of the last
        ' support's left face picks the last span.
        If X < GRAPHIC_Doi_Toa_Do_X(Return_Section_Support_Right(0)) Then
            SYS_GRAPHIC_Select_Object_ID = 1
        End If
        If Not X < GRAPHIC_Doi_Toa_Do_X(Return_Section_Support_Left(Data_Section_Span_Num)) Then
            SYS_GRAPHIC_Select_Object_ID = Data_Section_Span_Num
        End If
        Dim MinX As Decimal
        Dim MaxX As Decimal
        For I As Integer = 1 To Data_Section_Span_Num
            MinX = (Return_Section_Support_Left(I - 1) + Return_Section_Support_Right(I - 1)) / 2
            MaxX = (Return_Section_Support_Left(I) + Return_Section_Support_Right(I)) / 2
            MinX = GRAPHIC_Doi_Toa_Do_X(MinX)
            MaxX = GRAPHIC_Doi_Toa_Do_X(MaxX)
            If MinX <= X And X < MaxX Then
                SYS_GRAPHIC_Select_Object_ID = I
                Exit For
            End If
        Next
        ' Each span is one row in the geometry grid, the bottom-bar grid and the top-bar grid, so
        ' the same row index is highlighted in all three.
        SYS_GRAPHIC_Select_Mode_ID = 3
        With frmDrawSection1
            .dataGEO_Span(0, SYS_GRAPHIC_Select_Object_ID - 1).Selected = True
            .dataBarBottom(0, SYS_GRAPHIC_Select_Object_ID - 1).Selected = True
            .dataBarTop(0, SYS_GRAPHIC_Select_Object_ID - 1).Selected = True
        End With
        '======================================Mask đang chọn đối tượng nhịp số n ===========================
    End Sub
    ''' <summary>
    ''' Sets default reinforcement for every span, then derives bar continuity over each support
    ''' from span levels alone.
    ''' </summary>
    Sub Section_Tu_Dong_Bo_Tri_Thep()
        'Nhịp
        For I As Integer = 1 To Data_Section_Span_Num
            With Data_Section_Span_List(I)
                '============================ Thép dưới
                .B_Bar_Bottom.A_Type = 2 'Gối đỡ
                .B_Bar_Bottom.B_BAR.A_SH = "?"
                .B_Bar_Bottom.B_BAR.B_Fi = 8
                .B_Bar_Bottom.B_BAR.C_A = 150

                .B_Bar_Bottom.C_SNode.A_SH = "?"
                .B_Bar_Bottom.C_SNode.B_Fi = 8
                .B_Bar_Bottom.C_SNode.C_A = 150
                '================================= thép trên 
                .C_Bar_Top.A_Type = 2 'Gối đỡ
                .C_Bar_Top.B_BarLeft.A_BAR.A_SH = "?"
                .C_Bar_Top.B_BarLeft.A_BAR.B_Fi = 10
                .C_Bar_Top.B_BarLeft.A_BAR.C_A = 150
                ' The top bar length is a quarter of the clear span, converted with CInt and then
                ' passed through Round_50_SAN. For example, a clear span of 2780 gives 695 before
                ' rounding.
                .C_Bar_Top.B_BarLeft.A_BAR.D_Lenght = Round_50_SAN(CInt(Return_Section_Nhip_Thong_Thuy(I) / 4))

                .C_Bar_Top.B_BarLeft.B_SNode.A_SH = "CT"
                .C_Bar_Top.B_BarLeft.B_SNode.B_Fi = 6
                .C_Bar_Top.B_BarLeft.B_SNode.C_A = 200


                .C_Bar_Top.C_BarRight.A_BAR.A_SH = "?"
                .C_Bar_Top.C_BarRight.A_BAR.B_Fi = 10
                .C_Bar_Top.C_BarRight.A_BAR.C_A = 150
                .C_Bar_Top.C_BarRight.A_BAR.D_Lenght = Round_50_SAN(CInt(Return_Section_Nhip_Thong_Thuy(I) / 4))

                .C_Bar_Top.C_BarRight.B_SNode.A_SH = "CT"
                .C_Bar_Top.C_BarRight.B_SNode.B_Fi = 6
                .C_Bar_Top.C_BarRight.B_SNode.C_A = 200
            End With
        Next

        'Gối
        Data_Section_Support_List(0).D_Thep_Duoi_Lien_Tuc = False
        ' The end supports 0 and Span_Num never get continuous bars, and the loop below visits
        ' interior supports only.
        Data_Section_Support_List(0).E_Thep_Tren_Lien_Tuc = False
        Data_Section_Support_List(Data_Section_Span_Num).D_Thep_Duoi_Lien_Tuc = False
        Data_Section_Support_List(Data_Section_Span_Num).E_Thep_Tren_Lien_Tuc = False

        For I As Integer = 1 To Data_Section_Span_Num - 1
            Dim tDS1 As DATA_SECTION_SPAN_INFO = Data_Section_Span_List(I)
            Dim tDS2 As DATA_SECTION_SPAN_INFO = Data_Section_Span_List(I + 1)
            Data_Section_Support_List(I).D_Thep_Duoi_Lien_Tuc = False
            Data_Section_Support_List(I).E_Thep_Tren_Lien_Tuc = False
            '************************************************************************
            If tDS1.A_GEO.B_Dy - tDS1.A_GEO.A_Thick = tDS2.A_GEO.B_Dy - tDS2.A_GEO.A_Thick Then
                ' Bottom bars run through when the bottom faces (B_Dy - A_Thick) match exactly.
                ' For example, 0 - 120 and -30 - 90 both give -120, so the bars are continuous
                ' even though the tops differ.
                Data_Section_Support_List(I).D_Thep_Duoi_Lien_Tuc = True
            End If
            '************************************************************************
            If tDS1.A_GEO.B_Dy = tDS2.A_GEO.B_Dy Then
                ' Top bars run through only when both spans have the same top level B_Dy.
                Data_Section_Support_List(I).E_Thep_Tren_Lien_Tuc = True
            End If
            '************************************************************************
        Next
    End Sub
    ''' <summary>
    ''' Recomputes bottom-bar continuity for one support after an edit. It allows a level step that
    ''' the automatic layout does not, but it also requires matching bars.
    ''' </summary>
    Sub Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(ByVal Sup_ID As Integer)
        Dim tBoolean As Boolean = True
        'Kiểm tra gối đầu cuối
        If Sup_ID = 0 Or Sup_ID = Data_Section_Span_Num Then
            tBoolean = False
            GoTo KetThuc
        End If

        '-----------------------Kiểm tra đứ thép dưới  + độ sâu -45  + Dừng
        Dim tDS1 As DATA_SECTION_SPAN_INFO = Data_Section_Span_List(Sup_ID)
        Dim tDS2 As DATA_SECTION_SPAN_INFO = Data_Section_Span_List(Sup_ID + 1)
        '====================================0 không liên tục..................................
        If tDS1.B_Bar_Bottom.A_Type = 1 Or tDS2.B_Bar_Bottom.A_Type = 1 Then
            ' A bottom bar type of 1 on either adjacent span rules out continuity.
            tBoolean = False
            GoTo KetThuc
        Else
            'Kiểm tra chênh lệch độ sâu của nhịp
            If Math.Abs(tDS1.A_GEO.B_Dy - tDS1.A_GEO.A_Thick - (tDS2.A_GEO.B_Dy - tDS2.A_GEO.A_Thick)) > 50 Then
                ' Bottom faces may differ by up to 50. For example, -120 and -150 (difference 30)
                ' pass, while -120 and -180 (difference 60) fail. The bars must then have the same
                ' diameter and spacing.
                tBoolean = False
                GoTo KetThuc
            End If
            'Kiểm tra bố trí thép
            If tDS1.B_Bar_Bottom.B_BAR.B_Fi = tDS2.B_Bar_Bottom.B_BAR.B_Fi _
                And tDS1.B_Bar_Bottom.B_BAR.C_A = tDS2.B_Bar_Bottom.B_BAR.C_A Then
                'OK thỏa mãn
                tBoolean = True
            Else
                'QUAY VE HIEHN TRAI THAI CU
                tBoolean = False
                GoTo KetThuc
            End If
        End If
KetThuc:
        ' Every path sets tBoolean before reaching KetThuc, so the support flag is written exactly
        ' once here.
        Data_Section_Support_List(Sup_ID).D_Thep_Duoi_Lien_Tuc = tBoolean
    End Sub
    ''' <summary>
    ''' Recomputes top-bar continuity for one support from the bar types, top levels and bars of the
    ''' spans on both sides.
    ''' </summary>
    Sub Section_Xet_Tinh_Lien_Tuc_Thep_Tren(ByVal Sup_ID As Integer)
        Dim tBoolean As Boolean = True
        'Kiểm tra gối đầu cuối
        If Sup_ID = 0 Or Sup_ID = Data_Section_Span_Num Then
            tBoolean = False
            GoTo KetThuc
        End If
        '-----------------------Kiểm tra đứ thép dưới  + độ sâu -45 +vịt trí đặt thép +dừng
        Dim tDS1 As DATA_SECTION_SPAN_INFO = Data_Section_Span_List(Sup_ID)
        Dim tDS2 As DATA_SECTION_SPAN_INFO = Data_Section_Span_List(Sup_ID + 1)
        If tDS1.C_Bar_Top.A_Type = 1 Or tDS2.C_Bar_Top.A_Type = 1 Then
            tBoolean = False
            GoTo KetThuc
        End If
        ' Type 3 gives a span only a left top bar and type 4 only a right one (see the dimension
        ' chain in Draw_Section_SAN_Span_Ex). So a left span of type 3, or a right span of type 4,
        ' leaves no top bar over this support.
        If tDS1.C_Bar_Top.A_Type = 3 Or tDS2.C_Bar_Top.A_Type = 4 Then
            tBoolean = False
            GoTo KetThuc
        End If
        '*************************************************70 không liên tục..................................

        If tDS1.A_GEO.B_Dy = tDS2.A_GEO.B_Dy Then
            ' The two bars compared are the ones that meet over the support: the left span's right
            ' bar and the right span's left bar. Both diameter and spacing must match.
            If tDS1.C_Bar_Top.C_BarRight.A_BAR.B_Fi = tDS2.C_Bar_Top.B_BarLeft.A_BAR.B_Fi _
                And tDS1.C_Bar_Top.C_BarRight.A_BAR.C_A = tDS2.C_Bar_Top.B_BarLeft.A_BAR.C_A Then
                'OK thỏa mãn
                tBoolean = True
            Else
                'QUAY VE HIEHN TRAI THAI CU
                tBoolean = False
                GoTo KetThuc
            End If
        Else
            tBoolean = False
            GoTo KetThuc
        End If
KetThuc:
        Data_Section_Support_List(Sup_ID).E_Thep_Tren_Lien_Tuc = tBoolean
    End Sub

    Sub Section_ViewAutoCAD()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim tvs2(0) As TypedValue
        tvs2.SetValue(New TypedValue(DxfCode.Start, "GHOST"), 0)
        Dim es As SelectionFilter = New SelectionFilter(tvs2)
        Dim obj_sel As PromptSelectionResult = ed.GetSelection(es)
    End Sub
    '========================================================================================================================================
    '------------------------------- Vẽ mặt cắt sàn theo AutoCAD
    Public Sub Draw_Section_SAN()
        'Lấy điểm chèn
        Dim InsPoint As Autodesk.AutoCAD.Geometry.Point3d
        InsPoint = Get_Point_SAN("Chọn điểm chèn:")

        ' SYS_GET_OUT_SAN is tested after the point prompt and again after Khoi_Tao_sxcad, so
        ' nothing is saved or drawn once it is set.
        If SYS_GET_OUT_SAN Then Exit Sub
        '    'Copyfile (File Temp) ra file thực
        Project_Save_As_Ex(Return_App_Path_SAN() & SYS_File_Section_Temp)
        '    'Khởi tạo sxcad()  từ đó thay đổi tên file sxcad
        mdl_setup_sxcad.Khoi_Tao_sxcad()
        If SYS_GET_OUT_SAN Then Exit Sub
        '    'Vẽ mặt cắt
        'Xác định kích thước mặt bằng
        Dim tDS As DATA_SECTION_SPAN_INFO = Data_Section_Span_List(1)
        ' The vertical extent covers all spans: Ymax is the highest top and Ymin the lowest
        ' bottom. Span 1 seeds both values, so at least one span must exist.
        SYS_Section_Ymax = tDS.A_GEO.B_Dy
        SYS_Section_Ymin = tDS.A_GEO.B_Dy - tDS.A_GEO.A_Thick
        For I As Integer = 2 To Data_Section_Span_Num
            tDS = Data_Section_Span_List(I)
            If SYS_Section_Ymax < tDS.A_GEO.B_Dy Then SYS_Section_Ymax = tDS.A_GEO.B_Dy
            If SYS_Section_Ymin > tDS.A_GEO.B_Dy - tDS.A_GEO.A_Thick Then SYS_Section_Ymin = tDS.A_GEO.B_Dy - tDS.A_GEO.A_Thick
        Next
        ' Extra room below the lowest bottom. For example, spans with Dy 0 and thickness 120 and
        ' with Dy -50 and thickness 150 give Ymin -200, which becomes -400.
        SYS_Section_Ymin = SYS_Section_Ymin - 200
        '----------Đặt DimStyle đang vẽ
        SYS_Draw_Scale_SAN_SAN = 25
        SYS_DIM_STYLE_SAN = "SDIM25"
        Create_Dim_Style_SAN(25)

        'Vẽ Axis
        Draw_Section_SAN_Axis_Ex(InsPoint)
        '----------------------------------------------------------------------
        'Vẽ Span
        Draw_Section_SAN_Span_Ex(InsPoint)
        'Vẽ Support
        Draw_Section_SAN_Support_Ex(InsPoint)
        'Vẽ Thép
        Draw_Section_SAN_Span_Bar_Ex(InsPoint)
        ' The steps run in order (axes, span outlines, supports, span bars, support bars), and the
        ' form is closed only after all of them.
        Draw_Section_SAN_Support_Bar_Ex(InsPoint)
        '--------------------------End   Draw Section -------------------------
        frmDrawSection1.Close()
    End Sub
    '------------------------------------------------------
    Sub Draw_Section_SAN_Axis_Ex(ByVal InsPoint As Autodesk.AutoCAD.Geometry.Point3d)
        ' Draws a vertical line for each axis, a chain of dimensions between neighbouring axes,
        ' and one overall dimension.
        Dim X As Decimal = InsPoint.X
        Dim Y As Decimal = InsPoint.Y
        '---------------------------Vẽ line Axis
        For I = 1 To Data_Section_Axis_Num
            Dim Line_X2 As Decimal = Return_Section_Toa_Do_So_Voi_Goc(Data_Section_Axis_List(I).A_Toa_Do)

            ' Each axis line runs from H1 below Ymin to H4 above Ymax, so those extents must be
            ' computed first, as Draw_Section_SAN does.
            Add_Line_SAN(X + Line_X2, Y + SYS_Section_Ymin - SYS_Section_H1, X + Line_X2, Y + SYS_Section_Ymax + SYS_Section_H4, SYS_L_VTS_AXIS)
        Next
        '---------------------------Vẽ Dim các trục
        Dim Dim_X1 As Decimal
        Dim Dim_X2 As Decimal
        ' Dimensions between consecutive axes sit at offset -H2. The overall dimension further
        ' down uses -H2 - H3, so the two rows do not overlap.
        For I = 2 To Data_Section_Axis_Num
            Dim_X1 = Return_Section_Toa_Do_So_Voi_Goc(Data_Section_Axis_List(I - 1).A_Toa_Do)
            Dim_X2 = Return_Section_Toa_Do_So_Voi_Goc(Data_Section_Axis_List(I).A_Toa_Do)
            Add_DimX_SAN(X + Dim_X1, X + Dim_X2, Y + SYS_Section_Ymin - SYS_Section_H1, -SYS_Section_H2)
        Next
        ' The overall dimension spans the first to the last axis. With a single axis it has zero
        ' length.
        Dim_X1 = Return_Section_Toa_Do_So_Voi_Goc(Data_Section_Axis_List(1).A_Toa_Do)
        Dim_X2 = Return_Section_Toa_Do_So_Voi_Goc(Data_Section_Axis_List(Data_Section_Axis_Num).A_Toa_Do)
        Add_DimX_SAN(X + Dim_X1, X + Dim_X2, Y + SYS_Section_Ymin - SYS_Section_H1, -SYS_Section_H2 - SYS_Section_H3)

    End Sub
    Sub Draw_Section_SAN_Span_Ex(ByVal InsPoint As Autodesk.AutoCAD.Geometry.Point3d)
        Dim X As Decimal = InsPoint.X
        Dim Y As Decimal = InsPoint.Y
        '-------------Khai báo biến
        For I = 1 To Data_Section_Span_Num
            ' X1 is the right face of the support on the left and X2 the left face of the support
            ' on the right, so the drawn slab covers only the clear span.
            Dim X1 As Decimal = X + Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Right(I - 1))
            Dim X2 As Decimal = X + Return_Section_Toa_Do_So_Voi_Goc(Return_Section_Support_Left(I))
            Dim Y21 As Decimal = Y + Data_Section_Span_List(I).A_GEO.B_Dy
            Dim Y22 As Decimal = Y21 - Data_Section_Span_List(I).A_GEO.A_Thick
            ' The top edge is drawn at B_Dy and the bottom edge at B_Dy - A_Thick, both on the
            ' border layer.
            Add_Line_SAN(X1, Y21, X2, Y21, SYS_L_VTS_BORDER)
            Add_Line_SAN(X1, Y22, X2, Y22, SYS_L_VTS_BORDER)
            Dim tArrayList As New ArrayList
            tArrayList.Add(X1) 'Vẽ X1
            With Data_Section_Span_List(I)
                ' The dimension chain marks where top bars end. For example, X1 110, X2 2890 and
                ' bars of 700 with type 2 give points 110, 810, 2190 and 2890. Type 1 leaves only
                ' X1 and X2.
                If .C_Bar_Top.A_Type = 2 Or .C_Bar_Top.A_Type = 3 Then tArrayList.Add(X1 + .C_Bar_Top.B_BarLeft.A_BAR.D_Lenght)
                If .C_Bar_Top.A_Type = 2 Or .C_Bar_Top.A_Type = 4 Then tArrayList.Add(X2 - .C_Bar_Top.C_BarRight.A_BAR.D_Lenght)
            End With
            tArrayList.Add(X2) 'Vẽ X2

            ' Each consecutive pair of points gets one dimension above the section at offset H5,
            ' e.g. 700, 1380 and 700 for the points above.
            For J = 1 To tArrayList.Count - 1
                Add_DimX_SAN(tArrayList.Item(J - 1), tArrayList.Item(J), Y + SYS_Section_Ymax + SYS_Section_H4, SYS_Section_H5)
            Next

            '=============---------------------------------------------------------==============----------------------
        Next
        '-------------Vẽ
    End Sub
End Module
