' Draws slab reinforcement bars into the active AutoCAD drawing and reads them back to build a bar
' schedule. DRAW_Thep_Tren_Thang and DRAW_Thep_Tren_Thang_Ex place bars; the second tags its
' polyline with an xdata string of the form code!Fi@spacing#count$L1 under application
' SYS_XData_App_SAN. Return_Bar_List cuts a selection down to bar polylines and texts, and
' Return_Bar_List_Ex parses their xdata into the shared 1-based array Data_Bar_List, counted by
' Data_Bar_Num_SAN, then sorts it. Return_Thong_Ke_List must run after that: it merges the parsed
' bars into rows of TK_List_SAN, counted by TK_Num_SAN, and writes each bar's row number back into
' its A_Index.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam.StringExtensions
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Internal.Utils
Partial Module mdlVeSan
#If False Then ' mdlVeSan.BarLabelsDims.vb declares SYS_XData_App_SAN, which the build takes
    Public Const SYS_XData_App_SAN = "ZENVONIX"
#End If
    '--------------------------------Global Variable --- Các biến toàn cục-----------

    Public Function DRAW_Thep_Tren_Thang(ByVal PT1 As Point3d, ByVal PT2 As Point3d, ByVal PT3 As Point3d, ByVal PT4 As Point3d, Optional stname As String = "*") As ObjectId
        ' Builds a bar line from PT1–PT2 and a distribution line from PT3–PT4, hands both to
        ' InsertSteel and returns the ObjectId it gives back. Diameter, spacing, direction
        ' G_PHUONG and the L1/L3 lengths are all read from SYS_Work_Log, so that record must be
        ' filled before the call; stname is passed through unchanged.
        Dim S_Fi As Integer, tA_Buoc_Thep As Integer
        Dim GOC As Double
        Dim Xo As Double, Yo As Double, HasB As Double
        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double
        Dim X3 As Double, Y3 As Double, X4 As Double, Y4 As Double
        Dim L_DO_DAI_LONG_THANG_PLOT As Integer
        Dim tCODE As String

        S_Fi = SYS_Work_Log.B_FI
        tA_Buoc_Thep = SYS_Work_Log.C_A                        'Nhap vao GUI DIALOG
        Dim SL_Thep_Phu As Integer
        tCODE = CREATE_NEW_OBJECT_CODE()

        Dim Length4 As Double
        Length4 = Khoang_Cach_Hai_Diem_by_Point(PT3, PT4)
        SL_Thep_Phu = Length4 / tA_Buoc_Thep + 1
        L_DO_DAI_LONG_THANG_PLOT = Khoang_Cach_Hai_Diem_by_Point(PT1, PT2) - 2 * SYS_SLAB_Ao

        GOC = Goc_Doan_Thang_by_Point(PT1, PT2)
        ' When the angle falls outside [-π/2, π/2), the points go through Trao_Doi_Gia_Tri_SAN and
        ' GOC is read again, so the offsets below use the angle of the points as they are after
        ' that call.
        If GOC >= Math.PI / 2 Or GOC < -Math.PI / 2 Then 'Hơn 90 thì phải quay lại giá trị đoạn thẳng và quay GOC xuống 180
            Trao_Doi_Gia_Tri_SAN(PT1, PT2)
            GOC = Goc_Doan_Thang_by_Point(PT1, PT2)
        End If
        'THEP DOAN DAU
        X1 = PT1.X + SYS_Draw_Scale_SAN_SAN * Math.Cos(GOC)
        Y1 = PT1.Y + SYS_Draw_Scale_SAN_SAN * Math.Sin(GOC)
        X2 = PT2.X - SYS_Draw_Scale_SAN_SAN * Math.Cos(GOC)
        Y2 = PT2.Y - SYS_Draw_Scale_SAN_SAN * Math.Sin(GOC)
        X3 = X1 / 2 + X2 / 2
        Y3 = Y1 / 2 + Y2 / 2
        ' G_PHUONG 1 (X) or 2 (Y) replaces the angle-based points with axis-aligned ones; any
        ' other value keeps the angle-based values from above.
        Select Case SYS_Work_Log.G_PHUONG
            Case = 1   ' theo phuong X
                X1 = PT1.X + SYS_Draw_Scale_SAN_SAN
                X2 = PT2.X - SYS_Draw_Scale_SAN_SAN
                X3 = X1 / 2 + X2 / 2
                Y1 = PT1.Y
                Y2 = Y1
                Y3 = Y1
                SL_Thep_Phu = Math.Abs(PT3.Y - PT4.Y) / tA_Buoc_Thep + 1
                L_DO_DAI_LONG_THANG_PLOT = Math.Abs(PT2.X - PT1.X) - 2 * SYS_SLAB_Ao
            Case = 2   ' theo phuong Y
                X1 = PT1.X
                X2 = X1
                X3 = X1
                Y1 = Math.Min(PT1.Y, PT2.Y) + SYS_Draw_Scale_SAN_SAN
                Y2 = Math.Max(PT1.Y, PT2.Y) - SYS_Draw_Scale_SAN_SAN
                SL_Thep_Phu = Math.Abs(PT3.X - PT4.X) / tA_Buoc_Thep + 1
                L_DO_DAI_LONG_THANG_PLOT = Math.Abs(PT1.Y - PT2.Y) - 2 * SYS_SLAB_Ao
        End Select

        ' Snaps PT2 onto PT1's axis so the bar is exactly horizontal or vertical, e.g. PT1 (0,0)
        ' and PT2 (5000,37) with G_PHUONG 1 give PT2 (5000,0); PT2 also takes PT1's Z.
        If SYS_Work_Log.G_PHUONG = 1 Then PT2 = New Point3d(PT2.X, PT1.Y, PT1.Z)
        If SYS_Work_Log.G_PHUONG = 2 Then PT2 = New Point3d(PT1.X, PT2.Y, PT1.Z)

        ' The two ends are each moved from one endpoint toward the other with D_Lop_norlazo_ve, so
        ' the drawn bar runs between these insets rather than the picked points.
        Dim P1 As Autodesk.AutoCAD.Geometry.Point3d = mdl_ve.Polar(PT1, PT2, SYS_Config_SAN.D_Lop_norlazo_ve)
        Dim P2 As Autodesk.AutoCAD.Geometry.Point3d = mdl_ve.Polar(PT2, PT1, SYS_Config_SAN.D_Lop_norlazo_ve)

        Dim New_Line_Container As New Autodesk.AutoCAD.DatabaseServices.Line(P1, P2)
        Dim Phu As New Autodesk.AutoCAD.DatabaseServices.Line(PT3, PT4)

        ' The label joins diameter, SYS_A_Symbol and spacing (10 and 200 give "10" & symbol &
        ' "200"); the length text formats L1 and L3 with "0.##" around "|", so 1.5 and 2 give
        ' "1.5|2".
        Return Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(New_Line_Container, "", S_Fi.ToString & SYS_A_Symbol & tA_Buoc_Thep, SYS_Work_Log.E_L1.ToString("0.##") + "|" + SYS_Work_Log.F_L3.ToString("0.##"), Phu, "THEP-LOAI 2", False, 0, stname)
    End Function
    ''' <summary>
    ''' Draws one straight bar as a two-point polyline on the top steel layer, with a diameter label
    ''' on one side of Xo,Yo and a "?" number marker in a circle on the other, all tied together by
    ''' tCODE.
    ''' </summary>
    Public Sub DRAW_Thep_Tren_Thang_Ex(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Xo As Double, ByVal Yo As Double, ByVal Fi As Integer, ByVal tA As Integer, ByVal Quantity As Integer, ByVal L1 As Double, ByVal tCODE As String, ByVal Type_ID As Integer)
        Dim tTEXT As String
        Dim GOC As Double
        Dim Cr_List As New ArrayList
        ' Builds the xdata string that Return_Bar_List_Ex splits on "!", "@", "#" and "$"; code
        ' B12, Fi 10, spacing 200, 25 bars and L1 3500 give "B12!10@200#25$3500", which that
        ' parser reads fully for types 1–4 and 9.
        tTEXT = tCODE & "!" & Fi & "@" & tA & "#" & Quantity & "$" & L1
        GOC = Math.Atan2(Y2 - Y1, X2 - X1)
        Cr_List.Add(New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1))
        Cr_List.Add(New Autodesk.AutoCAD.Geometry.Point2d(X2, Y2))
        ' Type_ID is passed with the text, and Return_Bar_List_Ex reads it back from the 1070
        ' group to choose how to parse.
        Add_PLine_SAN_with_XData(Cr_List, SYS_L_VTS_STEEL_TOP, tTEXT, Type_ID)
        ' The label sits one SYS_Draw_Scale_SAN_SAN to the left of the bar direction (GOC + π/2);
        ' with GOC = 0 and scale 1 it lands at (Xo, Yo + 1). %%C is AutoCAD's diameter-symbol
        ' code.
        Add_Text_THEP_with_XData((Xo + SYS_Draw_Scale_SAN_SAN * Math.Cos(GOC + Math.PI / 2)), (Yo + SYS_Draw_Scale_SAN_SAN * Math.Sin(GOC + Math.PI / 2)), "%%C" & Fi & SYS_A_Symbol & tA, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, GOC, tCODE)
        ' The number text goes to the opposite side (GOC − π/2) at a distance of one scaled text
        ' height, and the circle on the next line uses the same centre with that same length as
        ' its radius.
        Add_Text_SOTHEP_with_XData((Xo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Cos(GOC - Math.PI / 2)), (Yo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Sin(GOC - Math.PI / 2)), "?", SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, GOC, tCODE)
        Add_Circle_SOTHEP_with_XDATA((Xo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Cos(GOC - Math.PI / 2)), (Yo + SYS_Text_Height * SYS_Draw_Scale_SAN_SAN * Math.Sin(GOC - Math.PI / 2)), SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, tCODE)
    End Sub
    ''' <summary>
    ''' Collects bar entities from a selection and passes them to Return_Bar_List_Ex, which refills
    ''' Data_Bar_List.
    ''' </summary>
    Public Sub Return_Bar_List(ByVal acSSet As Autodesk.AutoCAD.EditorInput.SelectionSet)
        ' Only AutoCAD runtime exceptions are caught. Others, such as an array too small, reach
        ' the caller.
        Try
            Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
            'COUNTER
            Dim i As Integer, j As Integer
            Dim ze As String
            'RETURN ALL STEEL ZO ARRAY LIST Cr_List
            Dim Cr_List As New ArrayList
            Dim obj As SelectedObject
            Dim ED As Entity
            Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
                For Each obj In acSSet
                    ' Each kept entry is the SelectedObject itself, not its entity;
                    ' Return_Bar_List_Ex reads .ObjectId from it late-bound.
                    If Not IsDBNull(obj) Then
                        ED = acTrans.GetObject(obj.ObjectId, OpenMode.ForRead)
                        'Loại bỏ tất cả các đối tượng không có layer=?
                        If (ED.Layer = SYS_L_VTS_STEEL_BOTTOM Or ED.Layer = SYS_L_VTS_STEEL_TOP) And ED.GetType.Name = "Polyline" Then
                            Cr_List.Add(obj)
                        End If
                        ' Texts on the non-print layer are kept too and become ZORO records in
                        ' Return_Bar_List_Ex.
                        If ED.Layer = SYS_L_KHONG_IN_SAN And ED.GetType.Name = "DBText" Then
                            Cr_List.Add(obj)
                        End If
                    End If
                Next
                ' Nothing is modified; the commit only closes the read transaction before
                ' Return_Bar_List_Ex opens its own.
                acTrans.Commit()
            End Using
            Return_Bar_List_Ex(Cr_List)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' On an AutoCAD error the count is zeroed so later schedule code sees an empty list.
            Data_Bar_Num_SAN = 0
            MsgBox("Không đọc được dữ liệu thép: " & ex.Message, MsgBoxStyle.Exclamation, "Thông báo !")
        End Try
    End Sub
    ''' <summary>
    ''' Parses each entity's xdata into Data_Bar_List starting at index 1, then sorts the filled
    ''' part. Data_Bar_List must already be large enough for every entry; an index past its end is
    ''' not an AutoCAD exception and is not caught here.
    ''' </summary>
    Public Sub Return_Bar_List_Ex(ByVal acSSet As ArrayList)
        Try
            Dim i, j As Integer, sz, tCODE As String
            Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
            Data_Bar_Num_SAN = 0 ' REM COUNTER RECORD
            Dim b As Object
            Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
                For i = 0 To acSSet.Count - 1
                    b = acSSet(i)
                    If Not IsDBNull(b) Then 'Chép hết các bar vào ZORO ARRAY
                        Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity =
                         acTrans.GetObject(b.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                        If ent.GetType.Name = "Polyline" Then
                            Dim pline As Autodesk.AutoCAD.DatabaseServices.Polyline = ent

                            Dim ent1 As Autodesk.AutoCAD.DatabaseServices.DBObject

                            ent1 = acTrans.GetObject(pline.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = ent1.GetXDataForApplication(SYS_XData_App_SAN)

                            If Not rb Is Nothing Then
                                Dim z As String
                                Dim Kieu_Thep As Integer
                                Dim i1, i2, i3, i4, i6, i7 As Integer

                                z = ""
                                ' If the xdata holds several 1000 or 1070 groups, the last of each
                                ' wins; an entity with xdata but no 1000 group leaves z empty.
                                For Each TV As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                                    If TV.TypeCode = 1000 Then
                                        z = TV.Value
                                    End If
                                    If TV.TypeCode = 1070 Then
                                        Kieu_Thep = TV.Value
                                    End If
                                Next

                                ' The count is raised first, so the first record goes into
                                ' Data_Bar_List(1) and slot 0 is never written.
                                Data_Bar_Num_SAN = Data_Bar_Num_SAN + 1
                                With Data_Bar_List(Data_Bar_Num_SAN)
                                    ' IndexOf is 0-based while Left and Mid are 1-based, hence the
                                    ' +2 and −1. For "B1!10@200#5$3000": i1=2, i2=5, i3=9, i4=11,
                                    ' giving code "B1", Fi "10", spacing "200", count "5" and L1
                                    ' "3000".
                                    i1 = z.IndexOf("!")  'Chi so ky tu "!" trong xdata
                                    i2 = z.IndexOf("@")  'Chi so ky tu "@" trong xdata
                                    i3 = z.IndexOf("#")  'Chi so ky tu "#" trong xdata
                                    i4 = z.IndexOf("$")  'Chi so ky tu "$" trong xdata
                                    i6 = z.IndexOf("%")  'Chi so ky tu "%" trong xdata
                                    i7 = z.IndexOf("^")
                                    .B_CODE = Left(z, i1)
                                    .C_TYPE = Kieu_Thep
                                    .D_Fi = Mid(z, i1 + 2, i2 - i1 - 1)
                                    .E_A = Mid(z, i2 + 2, i3 - i2 - 1)
                                    .F_SL = Mid(z, i3 + 2, i4 - i3 - 1)
                                    ' Types 5–8 also carry "%L2^L3" after L1, so L1 stops at "%";
                                    ' for 1–4 and 9 everything after "$" is L1. Other types get no
                                    ' lengths from this step.
                                    Select Case Kieu_Thep
                                        Case = 1, 2, 3, 4, 9
                                            'Thép đai
                                            .G_L1 = Mid(z, i4 + 2)
                                        Case = 5, 6, 7, 8
                                            'THEP TOM HANG
                                            .G_L1 = Mid(z, i4 + 2, i6 - i4 - 1)
                                            .H_L2 = Mid(z, i6 + 2, i7 - i6 - 1)
                                            .I_L3 = Mid(z, i7 + 2)
                                    End Select
                                    ' Bottom-layer bars get layer 1 and top-layer bars and
                                    ' anything else get 2, so bottom bars sort first.
                                    If ent.Layer = SYS_L_VTS_STEEL_BOTTOM Then
                                        .K_Properties.A_Layer = 1
                                    Else
                                        .K_Properties.A_Layer = 2
                                    End If

                                    Dim pt1, pt2 As Autodesk.AutoCAD.Geometry.Point2d
                                    ' Each type reads its bar's run from different vertices: 5–6
                                    ' for type 1, 0–1 for 2, 3 and 9, 1–2 for 5–8; type 4 reads
                                    ' none here.
                                    Select Case Kieu_Thep
                                        Case = 1
                                            pt1 = pline.GetPoint2dAt(5)
                                            pt2 = pline.GetPoint2dAt(6)
                                        Case = 2, 3, 9
                                            pt1 = pline.GetPoint2dAt(0)
                                            pt2 = pline.GetPoint2dAt(1)
                                        Case = 4
                                        Case = 5, 6, 7, 8
                                            pt1 = pline.GetPoint2dAt(1)
                                            pt2 = pline.GetPoint2dAt(2)
                                    End Select
                                    ' Uses exact coordinate equality: a horizontal run gives axis
                                    ' 1 keyed by its Y and its lower X, a vertical run gives axis
                                    ' 2 keyed by its X and its lower Y, and a sloped run sets
                                    ' neither.
                                    If pt1.Y = pt2.Y Then
                                        .K_Properties.B_Axis = 1
                                        .K_Properties.C_Location = pt1.Y
                                        .K_Properties.D_Location_Sub = Math.Min(pt1.X, pt2.X)
                                    End If
                                    If pt1.X = pt2.X Then
                                        .K_Properties.B_Axis = 2
                                        .K_Properties.C_Location = pt1.X
                                        .K_Properties.D_Location_Sub = Math.Min(pt1.Y, pt2.Y)
                                    End If
                                End With

                            End If

                        Else
                            ' Non-polyline entries are treated as DBText, which Return_Bar_List
                            ' guarantees by filtering.
                            Dim ent3 As Autodesk.AutoCAD.DatabaseServices.DBText
                            ent3 = ent
                            Dim ent2 As Autodesk.AutoCAD.DatabaseServices.DBObject
                            ent2 = acTrans.GetObject(ent3.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = ent2.GetXDataForApplication(SYS_XData_App_SAN)

                            If Not rb Is Nothing Then
                                Dim z As String
                                Dim Kieu_Thep As Integer
                                z = ""
                                For Each TV As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                                    If TV.TypeCode = 1000 Then
                                        z = TV.Value
                                    End If
                                    If TV.TypeCode = 1070 Then
                                        Kieu_Thep = TV.Value
                                    End If
                                Next
                                Data_Bar_Num_SAN = Data_Bar_Num_SAN + 1
                                With Data_Bar_List(Data_Bar_Num_SAN)
                                    .B_CODE = "ZORO"
                                    .C_TYPE = Kieu_Thep
                                    .D_Fi = 6
                                    ' The text's 1000 string must be numeric: CDbl throws
                                    ' InvalidCastException otherwise, and that is not caught here.
                                    .H_L2 = CDbl(z)
                                    .K_Properties.A_Layer = 2
                                End With

                            End If

                        End If

                    End If
                Next

                acTrans.Commit() 'Thực hiện transaction 
            End Using
            'SẮP TĂNG DẦN THÔNG TIN THEO LAYER
            For i = 1 To Data_Bar_Num_SAN - 1
                For j = i + 1 To Data_Bar_Num_SAN
                    ' The four passes together order the records by layer, then axis, then
                    ' C_Location, then D_Location_Sub; each later pass swaps only records equal on
                    ' all earlier keys, so earlier orderings survive. For example, bottom
                    ' horizontal bars come first, lowest Y, then leftmost.
                    If Data_Bar_List(i).K_Properties.A_Layer > Data_Bar_List(j).K_Properties.A_Layer Then
                        Trao_Doi_Gia_Tri_SAN(Data_Bar_List(i), Data_Bar_List(j))
                    End If
                Next
            Next
            'SẮP TĂNG DẦN THÔNG TIN THEO PHƯƠNG CHUYỂN HƯỚNG
            For i = 1 To Data_Bar_Num_SAN - 1
                For j = i + 1 To Data_Bar_Num_SAN
                    ' After the first pass equal layers sit together, so this pass only reorders
                    ' axes inside one layer group.
                    If Data_Bar_List(i).K_Properties.A_Layer = Data_Bar_List(j).K_Properties.A_Layer And Data_Bar_List(i).K_Properties.B_Axis > Data_Bar_List(j).K_Properties.B_Axis Then
                        Trao_Doi_Gia_Tri_SAN(Data_Bar_List(i), Data_Bar_List(j))
                    End If
                Next
            Next

            'NOW SẮP TĂNG DẦN THÔNG TIN THEO LAYER, PHUONG, CƯ THANH HO
            For i = 1 To Data_Bar_Num_SAN - 1
                For j = i + 1 To Data_Bar_Num_SAN
                    ' Within one layer and axis, orders by the line position (Y for horizontal, X
                    ' for vertical).
                    If Data_Bar_List(i).K_Properties.A_Layer = Data_Bar_List(j).K_Properties.A_Layer And Data_Bar_List(i).K_Properties.B_Axis = Data_Bar_List(j).K_Properties.B_Axis And Data_Bar_List(i).K_Properties.C_Location > Data_Bar_List(j).K_Properties.C_Location Then
                        Trao_Doi_Gia_Tri_SAN(Data_Bar_List(i), Data_Bar_List(j))
                    End If
                Next
            Next
            'NOW SẮP TĂNG DẦN NEW THÔNG TIN THEO D_Location_Sub TANG DAN
            For i = 1 To Data_Bar_Num_SAN - 1
                For j = i + 1 To Data_Bar_Num_SAN
                    ' Last tie-break: within one line position, orders by the lower start
                    ' coordinate.
                    If Data_Bar_List(i).K_Properties.A_Layer = Data_Bar_List(j).K_Properties.A_Layer And Data_Bar_List(i).K_Properties.B_Axis = Data_Bar_List(j).K_Properties.B_Axis And Data_Bar_List(i).K_Properties.C_Location = Data_Bar_List(j).K_Properties.C_Location And Data_Bar_List(i).K_Properties.D_Location_Sub > Data_Bar_List(j).K_Properties.D_Location_Sub Then
                        Trao_Doi_Gia_Tri_SAN(Data_Bar_List(i), Data_Bar_List(j))
                    End If
                Next
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Data_Bar_Num_SAN = 0
            MsgBox("Không đọc được dữ liệu thép: " & ex.Message, MsgBoxStyle.Exclamation, "Thông báo !")
        End Try

    End Sub
    ''' <summary>
    ''' Builds the schedule rows in TK_List_SAN from the sorted Data_Bar_List; Return_Bar_List_Ex
    ''' must run first. An AutoCAD exception ends the tally silently, leaving TK_Num_SAN at the rows
    ''' counted so far.
    ''' </summary>
    Public Sub Return_Thong_Ke_List()
        Try
            'THỐNG KÊ THÉP ĐẶT THANG (KHÔNG KIỂM TRA SAN CHẠY TỪ ĐÂU LÊN ĐÂU)
            TK_Num_SAN = 1 '0 1 2...Tổng số dòng bảng thống kê
            Dim IsExist As Boolean
            'THỐNG KE ĐAI TRUOC
            With TK_List_SAN(TK_Num_SAN)
                .A_Symbol = 1
                .B_Name = "SAN"
                .E_SL = 1
            End With
            For i As Integer = 1 To Data_Bar_Num_SAN
                ' Type 101 bars are not merged here; their lengths are summed into one row in the
                ' second loop.
                If Data_Bar_List(i).C_TYPE = SYS_ID_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU Then Continue For

                IsExist = False
                ' Searches only rows already made; a bar matching a row by type and size adds its
                ' count there instead of opening a new row.
                For j As Integer = 2 To TK_Num_SAN
                    'KHONG TINH BARCODE
                    If Kiem_Tra_Kieu_Thep_Va_Thong_Ke(Data_Bar_List(i).C_TYPE, TK_List_SAN(j).C_Type) = True And Kiem_Tra_Kich_Thuoc_Kieu_Thep_Va_Thong_Ke(Data_Bar_List(i), TK_List_SAN(j)) = True Then
                        TK_List_SAN(j).E_SL = TK_List_SAN(j).E_SL + Data_Bar_List(i).F_SL
                        ' A_Index stores the row number minus the header, so the first bar row is
                        ' 1.
                        Data_Bar_List(i).A_Index = j - 1
                        IsExist = True
                        Exit For
                    End If
                Next
                If IsExist = False Then
                    TK_Num_SAN = TK_Num_SAN + 1
                    With TK_List_SAN(TK_Num_SAN)
                        .A_Symbol = 2
                        ' The row name is its number after the header, e.g. the row at index 3 is
                        ' named "2".
                        .B_Name = "" & TK_Num_SAN - 1
                        .D_Fi = Data_Bar_List(i).D_Fi
                        .E_SL = Data_Bar_List(i).F_SL
                        ' Bar types map to schedule types: 1 becomes 3 with a weight from
                        ' Get_M_SAN, 2–4 and 9 become 1, and 5–8 become 8 with all three lengths;
                        ' other types get no type or length.
                        Select Case Data_Bar_List(i).C_TYPE
                            Case = 1
                                'Thép đai
                                .C_Type = 3
                                .G_L2 = Data_Bar_List(i).G_L1
                                .M_M = Get_M_SAN(.D_Fi)
                            Case = 2, 3, 4, 9
                                'Thép đai
                                .C_Type = 1
                                .G_L2 = Data_Bar_List(i).G_L1
                            Case = 5, 6, 7, 8
                                'THEP TOM HANG
                                .C_Type = 8
                                .F_L1 = Data_Bar_List(i).G_L1
                                .G_L2 = Data_Bar_List(i).H_L2
                                .H_L3 = Data_Bar_List(i).I_L3
                        End Select
                    End With
                    Data_Bar_List(i).A_Index = TK_Num_SAN - 1
                End If
            Next
            'NOW THỐNG KÊ THÉP DUC
            Dim ChieuDai As Decimal
            ChieuDai = 0
            For i As Integer = 1 To Data_Bar_Num_SAN
                ' Adds up H_L2 of every type 101 bar, e.g. 1200, 800 and 500 give 2500.
                If Data_Bar_List(i).C_TYPE <> SYS_ID_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU Then Continue For
                ChieuDai = ChieuDai + Data_Bar_List(i).H_L2
            Next
            ' The "CT" row is added only when some type 101 length exists; it is listed as
            ' quantity 1, diameter 6, with the summed length in G_L2.
            If ChieuDai > 0 Then 'NHÉT THÉP ĐỤC THEO (LAYOUT ĐAI THANG SE Không vẻ)
                TK_Num_SAN = TK_Num_SAN + 1
                With TK_List_SAN(TK_Num_SAN)
                    .A_Symbol = 2
                    .B_Name = "CT"
                    .C_Type = 1
                    .D_Fi = 6
                    .E_SL = 1
                    .G_L2 = ChieuDai
                End With
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub


End Module
