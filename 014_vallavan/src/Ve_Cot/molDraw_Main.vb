' Builds the WinForms views of the shared story and column data for a multi-storey model.
' Draw_General_Model rebuilds the main table panel from scratch. Each story gets one row, each
' column member gets one grid column, and the bottom row holds column section items plus a summary
' label. Draw_Detail_Section renders one column at one story as a scaled cross-section bitmap for
' the detail form's picture box, handing the actual drawing to Draw_Detail_Section_Ex: outline,
' cover line, main bars and stirrups. Both read Data_Story_Num, Data_Column_Num and the Data_*
' lists, so those must be filled before either is called.
Namespace Ve_Cot
Module molDraw_Main

    ''' <summary>
    ''' This and the four form fields below are read from FRMS.frmMain once, when the module is
    ''' first initialized, and keep those references afterwards.
    ''' </summary>
    Public frmMain As frmMain = FRMS.frmMain

    Public frmColumn_Add As frmColumn_Add = FRMS.frmMain.frmColumn_Add
    Public frmColumn_Detail As frmColumn_Detail = FRMS.frmMain.frmColumn_Detail
    Public frmProject_New As frmProject_New = FRMS.frmMain.frmProject_New
    Public frmStory_Group As frmStory_Group = FRMS.frmMain.frmStory_Group
    Public frmStory_Mod As frmStory_Mod = FRMS.frmMain.frmStory_Mod
#Region "Variables - System"
    'Biến tỷ lệ của TlpMain theo % frmMain. Chỉ dùng khi design cửa sổ!
    Public SYS_FRAME_GENERAL_TOP As Decimal = 10
    Public SYS_FRAME_GENERAL_LEFT As Decimal = 10
    Public SYS_FRAME_GENERAL_BOTTOM As Decimal = 10
    Public SYS_FRAME_GENERAL_RIGHT As Decimal = 10
    Public SYS_FRAME_GENERAL_X1 As Decimal = 150
    Public SYS_FRAME_GENERAL_Y1 As Decimal = 40
    Public SYS_FRAME_GENERAL_DX As Decimal = 150
    Public SYS_General_Model_Col_Start_ID As Integer = 1

#End Region

#Region "Variables - MODULE"
    ''' <summary>
    ''' Pixel margin kept clear on each side of the bitmap in Draw_Detail_Section_Ex; a
    ''' 400-pixel-wide bitmap leaves 380 pixels of drawing width.
    ''' </summary>
    Dim Gioi_Han_X_1 As Decimal = 10
    Dim Gioi_Han_Y_1 As Decimal = 10
#End Region

#Region "Draw - Frame | Model / tlpMain"
    ''' <summary>
    ''' Rebuilds tpMain from the current data on every call. Grid column 0 holds story items and
    ''' columns 1 to Data_Column_Num hold column items. Row Data_Story_Num is the bottom row,
    ''' holding the column section items and the totals label. Layout is suspended throughout, so
    ''' the panel is laid out once at the end.
    ''' </summary>
    Public Sub Draw_General_Model()
        frmMain.tpMain.SuspendLayout()
        ' Disposing a control removes it from its parent's Controls, so walking the index downward
        ' avoids skipping items as the collection shrinks.
        For i = frmMain.tpMain.Controls.Count - 1 To 0 Step -1
            frmMain.tpMain.Controls(i).Dispose()
        Next
        frmMain.tpMain.Controls.Clear()
        frmMain.tpMain.ColumnStyles.Clear()
        frmMain.tpMain.RowStyles.Clear()
        frmMain.tpMain.Height = 200
        ' One grid column for the story items, one per column member, and one spare.
        frmMain.tpMain.ColumnCount = Data_Column_Num + 2
        Dim ColStyle As New ColumnStyle(SizeType.Absolute, 180)
        frmMain.tpMain.ColumnStyles.Add(ColStyle)
        ' The first style gives the story column a fixed 180 pixels; each style added here is a
        ' fixed 200 pixels wide.
        For Col_ID = 1 To Math.Max(Data_Column_Num + 2, 2)
            ColStyle = New ColumnStyle(SizeType.Absolute, 200)
            frmMain.tpMain.ColumnStyles.Add(ColStyle)
            Debug.Print("Col_ID=" & Col_ID & " frmMain.tpMain.ColumnCount=" & frmMain.tpMain.ColumnCount)
        Next

        frmMain.tpMain.RowCount = Data_Story_Num + 1
        For Row_ID = 1 To Data_Story_Num
            ' Percent rows share the space above the fixed bottom row. With Height 200 and 3
            ' stories the weight is (200-40)/4 = 40. With 10 stories it is 160/11 ≈ 14.5, which is
            ' raised to the floor of 20.
            Dim RowStyle As New RowStyle(SizeType.Percent, Math.Max(20, (frmMain.tpMain.Height - 40) / (1 + Data_Story_Num)))
            frmMain.tpMain.RowStyles.Add(RowStyle)
            Debug.Print("Row_ID=" & Row_ID & " frmMain.tpMain.RowCount=" & frmMain.tpMain.RowCount)
        Next
        ' Fixed 40-pixel bottom row for the section items and the totals label.
        frmMain.tpMain.RowStyles.Add(New RowStyle(SizeType.Absolute, 40))

        '+Vẽ các Story
        For Story_ID = 1 To Data_Story_Num
            Dim ago As New StoryItem
            ' The list index runs backward from the row index, so the last story in the list sits
            ' in the top row. With 3 stories, row 0 shows story 3 and row 2 shows story 1.
            ago.tbTang.Text = Data_Story_List(Data_Story_Num - Story_ID + 1).A_Label.Trim
            ago.tbHeight.Text = Data_Story_List(Data_Story_Num - Story_ID + 1).B_Height.ToString("0")
            ' The custom format rounds to a whole number and appends the literal m, so a level of
            ' 12.6 shows as 13m.
            ago.tbElv.Text = Data_Story_List(Data_Story_Num - Story_ID + 1).C_Level.ToString("0m")
            ago.Dock = DockStyle.Left
            ' Story_ID on the item keeps the list index, not the grid row, so handlers on the item
            ' can look up the right story.
            ago.Story_ID = Data_Story_Num - Story_ID + 1
            frmMain.tpMain.Controls.Add(ago, 0, Story_ID - 1)
            ''-------------------------------------------------------------------------
            For Each ag As Control In ago.tbMain.Controls
                ' ago is declared inside the loop, so each lambda captures its own item. Hovering
                ' any child of tbMain highlights the whole item, and leaving restores tbMain's
                ' colour.
                AddHandler ag.MouseEnter, Function(s, e)
                                              ago.BackColor = SystemColors.Highlight
                                              Return True
                                          End Function
                AddHandler ag.MouseLeave, Function(s, e)
                                              ago.BackColor = ago.tbMain.BackColor
                                              Return True
                                          End Function
            Next
            ''-------------------------------------------------------------------------
        Next

        '+Vẽ các Column
        For Col_ID = 1 To Data_Column_Num

            '----------------------------------------------------
            For Story_ID = 1 To Data_Story_Num
                Dim xz As New ColumnItem
                xz.tbKT.Text = Data_Story_List(Data_Story_Num - Story_ID + 1).A_Label.Trim
                xz.tbThep.Text = Data_Story_List(Data_Story_Num - Story_ID + 1).B_Height.ToString("0")
                xz.Dock = DockStyle.Fill
                xz.Story_ID = Data_Story_Num - Story_ID + 1
                xz.Column_ID = Col_ID
                ' A cell is filled only where the column exists at that story; otherwise the grid
                ' cell stays empty.
                If Data_Column_Properties_List(xz.Column_ID, xz.Story_ID).A_Exist = True Then
                    Dim tKT As DATA_COLUMN_INFO = Data_Column_List(Col_ID)
                    ' Tiết diện
                    xz.tbKT.Text = If(tKT.F_Rectangle = True,
                                      Data_Column_Properties_List(xz.Column_ID, xz.Story_ID).B_Section.A_Cx & "x" & CStr(Data_Column_Properties_List(xz.Column_ID, xz.Story_ID).B_Section.B_Cy),
                                      "D" & CStr(Data_Column_Properties_List(xz.Column_ID, xz.Story_ID).B_Section.A_Cx))
                    ' Công thức thép tổng hợp
                    xz.tbThep.Text = Return_Tong_Hop_So_Luong_Thep_Doc(xz.Column_ID, xz.Story_ID)
                    ' Placed in the same row as its story item, because the row comes from the
                    ' loop counter while the data index is reversed.
                    frmMain.tpMain.Controls.Add(xz, Col_ID, Story_ID - 1)

                    '-------------------------------------------------------------------------
                    For Each ag As Control In xz.tbMain.Controls
                        AddHandler ag.MouseEnter, Function(s, e)
                                                      xz.BackColor = SystemColors.Highlight
                                                      Return True
                                                  End Function
                        AddHandler ag.MouseLeave, Function(s, e)
                                                      xz.BackColor = xz.tbMain.BackColor
                                                      Return True
                                                  End Function
                    Next
                    '-------------------------------------------------------------------------
                End If
            Next

            '----------------------------------------------------
            Dim ago As New ColumnSectionItem
            ' The text shows HCN for rectangular sections and Tròn otherwise; the section item
            ' sits in the bottom row under its column.
            ago.tbName.Text = Data_Column_List(Col_ID).A_Label.Trim
            ago.tbMC.Text = If(Data_Column_List(Col_ID).F_Rectangle = True, "HCN", "Tròn")
            ago.Dock = DockStyle.Fill
            ago.Column_ID = Col_ID
            frmMain.tpMain.Controls.Add(ago, Col_ID, Data_Story_Num)

            '-------------------------------------------------------------------------
            For Each ag As Control In ago.tbMain.Controls
                AddHandler ag.MouseEnter, Function(s, e)
                                              ago.BackColor = SystemColors.Highlight
                                              Return True
                                          End Function
                AddHandler ag.MouseLeave, Function(s, e)
                                              ago.BackColor = ago.tbMain.BackColor
                                              Return True
                                          End Function
            Next
            '-------------------------------------------------------------------------
        Next

        Dim Lbl As New Windows.Forms.Label
        Lbl.Text = "Tổng: " & Data_Story_Num & " tầng / " & Data_Column_Num & " cột"
        Lbl.ForeColor = Color.Lime
        Lbl.Anchor = CInt(AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom & AnchorStyles.Right)
        Lbl.Dock = DockStyle.Fill
        Lbl.Height = 20
        Lbl.TextAlign = ContentAlignment.MiddleCenter
        ' Shares the bottom row with the section items, in the story column, showing the story and
        ' column totals.
        frmMain.tpMain.Controls.Add(Lbl, 0, Data_Story_Num)

        Debug.Print("Draw_General_Frame_tlp: " & frmMain.tpMain.RowCount & " " & frmMain.tpMain.ColumnCount)
        Debug.Print("Total: " & Data_Column_Num & " " & Data_Story_Num)

        ' Resuming layout here applies every row, column and control added above in a single pass.
        frmMain.tpMain.ResumeLayout()
    End Sub
#End Region

#Region "Draw - Frame | Detail#1 / picSection"
    ''' <summary>
    ''' Draws into a new bitmap sized to picDetail, then swaps it in. The old image is disposed only
    ''' after the picture box holds the new one, so the box never shows a disposed image.
    ''' </summary>
    Public Sub Draw_Detail_Section(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)
        Dim Prog_Width As Integer = frmColumn_Detail.picDetail.Width
        Dim Prog_Height As Integer = frmColumn_Detail.picDetail.Height
        Dim Prog_Bitmap As New Bitmap(Prog_Width, Prog_Height)
        Draw_Detail_Section_Ex(Prog_Bitmap, Col_ID, GStory_ID)
        Dim Old_Image As Image = frmColumn_Detail.picDetail.Image
        frmColumn_Detail.picDetail.Image = Prog_Bitmap
        If Old_Image IsNot Nothing Then Old_Image.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the section of column Col_ID at story GStory_ID onto bm. All geometry is in model
    ''' units multiplied by one scale factor and centred on the bitmap. Model y is flipped, because
    ''' screen y grows downward.
    ''' </summary>
    Public Sub Draw_Detail_Section_Ex(ByVal bm As Bitmap, ByVal Col_ID As Integer, ByVal GStory_ID As Integer)
        Dim MainColor As Color = Color.Cyan

        ' The section size comes from this entry. A width or depth below 1 falls back to Regs.Get
        ' with the add form's text box, and then to SYS_DESIGN_Column_Cx or SYS_DESIGN_Column_Cy
        ' if it is still below 1.
        Dim tCOL As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        '-------------------------------------------------------------
        Regs.Get("ByDemands\NT\TKC", frmColumn_Add.txtCx.Name, frmColumn_Add.txtCx.Text, Nothing)
        Regs.Get("ByDemands\NT\TKC", frmColumn_Add.txtCy.Name, frmColumn_Add.txtCy.Text, Nothing)
        If tCOL.B_Section.A_Cx < 1 Then tCOL.B_Section.A_Cx = Regs.Get("ByDemands\NT\TKC", frmColumn_Add.txtCx.Name, frmColumn_Add.txtCx.Text, Nothing)
        If tCOL.B_Section.A_Cx < 1 Then tCOL.B_Section.A_Cx = SYS_DESIGN_Column_Cx
        If tCOL.B_Section.B_Cy < 1 Then tCOL.B_Section.B_Cy = Regs.Get("ByDemands\NT\TKC", frmColumn_Add.txtCy.Name, frmColumn_Add.txtCy.Text, Nothing)
        If tCOL.B_Section.B_Cy < 1 Then tCOL.B_Section.B_Cy = SYS_DESIGN_Column_Cy

        Dim Cx As Decimal = tCOL.B_Section.A_Cx
        Dim Cy As Decimal = tCOL.B_Section.B_Cy

        Dim Offset_End As Decimal = 7.5
        Dim Offset_End_Stirrup As Decimal = 5.5

        Dim Picture_Max_Size As Single = 350  'Kích thước MAX của tiết diện
        'Xác định phần Bitmap dùng để vẽ!
        Dim Bitmap_Height As Decimal = bm.Height - (2 * Gioi_Han_Y_1)
        ' Drawable area is the bitmap minus both margins.
        Dim Bitmap_Width As Decimal = bm.Width - (2 * Gioi_Han_X_1)

        'Điểm đầu của Vùng vẽ
        Dim Start_X_Origin As Decimal = Bitmap_Width / 2 + Gioi_Han_X_1
        ' The origin is taken before the 350 cap below, so it stays at the true centre; (Width -
        ' 20)/2 + 10 equals Width/2, the same point the circular branch uses.
        Dim Start_Y_Origin As Decimal = Bitmap_Height / 2 + Gioi_Han_Y_1

        'Kiểm tra giá trị MAX của tiết diện bê tông và thay đổi kích thước!
        If Bitmap_Height > Picture_Max_Size Then Bitmap_Height = Picture_Max_Size
        If Bitmap_Width > Picture_Max_Size Then Bitmap_Width = Picture_Max_Size

        ' Uniform scale fitting the section in the capped area. A 400x300 bitmap gives 380x280,
        ' capped to 350x280; a 300x500 section scales by min(280/500, 350/300) = 0.56, drawing at
        ' 168x280 pixels.
        Dim Ty_Le_Ve As Decimal = Math.Min(Bitmap_Height / Cy, Bitmap_Width / Cx)

        Cx = Cx * Ty_Le_Ve
        Cy = Cy * Ty_Le_Ve
        ' A 30-unit cover offset in pixels, 16.8 at scale 0.56; the stirrup offset is
        ' SYS_DESIGN_Bar_Ao in pixels minus that cover offset.
        Offset_End = 30 * Ty_Le_Ve
        Offset_End_Stirrup = SYS_DESIGN_Bar_Ao * Ty_Le_Ve - Offset_End
        '-------------------------------------------------------------

        Dim d_Org_xStart As Decimal = Start_X_Origin - (Cx / 2)
        Dim d_Org_xEnd As Decimal = Start_X_Origin + (Cx / 2)

        Dim d_Org_yStart As Decimal = Start_Y_Origin - (Cy / 2)
        Dim d_Org_yEnd As Decimal = Start_Y_Origin + (Cy / 2)

        ' Rectangular or circular drawing is chosen from Data_Column_List at
        ' SYS_Current_Column_ID, not at Col_ID.
        Dim tC As DATA_COLUMN_INFO = Data_Column_List(SYS_Current_Column_ID)

        ' Vẽ tiết diện
        Dim MeshColor As Color = Color.White
        ' Rectangle outline as four white 2-pixel edges between the scaled corners.
        If tC.F_Rectangle = True Then
            Add_Line(bm, d_Org_xStart, d_Org_yStart,
                     d_Org_xEnd, d_Org_yStart,
                     New Pen(MeshColor, 2))
            Add_Line(bm, d_Org_xStart, d_Org_yEnd,
                     d_Org_xEnd, d_Org_yEnd,
                     New Pen(MeshColor, 2))
            Add_Line(bm, d_Org_xStart, d_Org_yStart,
                     d_Org_xStart, d_Org_yEnd,
                     New Pen(MeshColor, 2))
            Add_Line(bm, d_Org_xEnd, d_Org_yStart,
                     d_Org_xEnd, d_Org_yEnd,
                     New Pen(MeshColor, 2))
        Else
            ' A circular section is drawn at the bitmap centre with its scaled diameter.
            Add_SNode(bm, 0.5 * bm.Width, 0.5 * bm.Height, Cx, False, MeshColor)
        End If
        ' Vẽ lớp bảo vệ
        Dim MeshColor2 As Color = Color.YellowGreen
        ' The cover line is inset by Offset_End from each edge and shortened by twice that along
        ' it. This leaves room for the corner arcs below, which give a rounded rectangle.
        If tC.F_Rectangle = True Then
            Add_Line(bm, d_Org_xStart + Offset_End * 2, d_Org_yStart + Offset_End,
                           d_Org_xEnd - Offset_End * 2, d_Org_yStart + Offset_End,
                           New Pen(MeshColor2, 4))
            Add_Line(bm, d_Org_xStart + Offset_End * 2, d_Org_yEnd - Offset_End,
                         d_Org_xEnd - Offset_End * 2, d_Org_yEnd - Offset_End,
                         New Pen(MeshColor2, 4))
            Add_Line(bm, d_Org_xStart + Offset_End, d_Org_yStart + Offset_End * 2,
                         d_Org_xStart + Offset_End, d_Org_yEnd - Offset_End * 2,
                         New Pen(MeshColor2, 4))
            Add_Line(bm, d_Org_xEnd - Offset_End, d_Org_yStart + Offset_End * 2,
                         d_Org_xEnd - Offset_End, d_Org_yEnd - Offset_End * 2,
                         New Pen(MeshColor2, 4))
            ' Each corner arc is centred 2×Offset_End in from both edges with radius Offset_End.
            ' The start angles 180, 270, 0 and 90 match top-left, top-right, bottom-right and
            ' bottom-left in turn.
            Add_Arc(bm, d_Org_xStart + Offset_End * 2, d_Org_yStart + Offset_End * 2, Offset_End, 180, 90, New Pen(MeshColor2, 4))
            Add_Arc(bm, d_Org_xEnd - Offset_End * 2, d_Org_yStart + Offset_End * 2, Offset_End, 270, 90, New Pen(MeshColor2, 4))
            Add_Arc(bm, d_Org_xEnd - Offset_End * 2, d_Org_yEnd - Offset_End * 2, Offset_End, 0, 90, New Pen(MeshColor2, 4))
            Add_Arc(bm, d_Org_xStart + Offset_End * 2, d_Org_yEnd - Offset_End * 2, Offset_End, 90, 90, New Pen(MeshColor2, 4))
        Else
            ' The circular cover line is a smaller circle, with its diameter reduced by twice the
            ' cover offset.
            Add_SNode(bm, 0.5 * bm.Width, 0.5 * bm.Height, Cx - Offset_End * 2, False, MeshColor2)
        End If

        'Xác định danh sách các thanh thép chủ. Trong mođun
        Dim tThep As COLUMN_BAR_INFO = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar

        ' Bars on a rectangle's perimeter, with corners counted once. With 4 bars along x and 3
        ' along y this is 2·4 + 2·3 − 4 = 10.
        If tC.F_Rectangle = True Then
            Dim j_Length As Integer = 2 * tThep.E_nCx + 2 * tThep.F_nCy - 4
            For j = 1 To j_Length
                ' Positions come back in model units about the section centre; 30 is the same
                ' cover distance scaled into Offset_End.
                Dim tS As POSITION_INFO = Return_SNode_Position_by_ID(Col_ID, GStory_ID, j, 30)

                Dim xS As Decimal = tS.A_X
                Dim yS As Decimal = tS.B_Y
                xS = Start_X_Origin + xS * Ty_Le_Ve
                yS = Start_Y_Origin - yS * Ty_Le_Ve 'Đổi dấu vẽ!

                Dim MyColor As Color = Color.Yellow
                ' When NUMBER_Check_So_Chan(j) holds and D_Fi_Use_Sub is set, the bar is drawn
                ' with the flag False; all others use True. Bar size is 20 model units scaled.
                If NUMBER_Check_So_Chan(j) And Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub = True Then
                    Add_SNode(bm, xS, yS, 20 * Ty_Le_Ve, False, MyColor)
                Else
                    Add_SNode(bm, xS, yS, 20 * Ty_Le_Ve, True, MyColor)
                End If
            Next
        Else
            ' A circular section uses only E_nCx as its bar count.
            Dim j_Length As Integer = tThep.E_nCx
            For j = 1 To j_Length
                ' Offset_End·3/Ty_Le_Ve converts back to model units: 30·s·3/s = 90.
                Dim tS As POSITION_INFO = Return_SNode_Position_by_ID(Col_ID, GStory_ID, j, Offset_End * 3 / Ty_Le_Ve)

                Dim xS As Decimal = tS.A_X
                Dim yS As Decimal = tS.B_Y
                xS = Start_X_Origin + xS * Ty_Le_Ve
                yS = Start_Y_Origin - yS * Ty_Le_Ve 'Đổi dấu vẽ!

                Dim MyColor As Color = Color.Yellow
                If NUMBER_Check_So_Chan(j) And Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub = True Then
                    Add_SNode(bm, xS, yS, 20 * Ty_Le_Ve, False, MyColor)
                Else
                    Add_SNode(bm, xS, yS, 20 * Ty_Le_Ve, True, MyColor)
                End If
            Next
        End If
        'Vẽ các đai hoặc buộc!

        'Xác hai đầu của thanh thép theo ID → Tìm tọa độ
        If tC.F_Rectangle = True Then
            ' Stirrups are drawn only for rectangular sections; a circular one gets none here.
            With Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup
                'Vẽ đai theo phương X!
                For i = 1 To .G_Sub_Nx
                    With Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
                        Dim ID1 As Integer = .C_Bar_ID_1
                        Dim ID2 As Integer = .D_Bar_ID_2
                        ' Bar index paired with ID1 for the vertical extent of an x-direction
                        ' stirrup. With 4 bars along x, 3 along y and ID1 = 2, this gives 8 + 3 −
                        ' 1 − 2 = 8. x spans bars ID1 to ID2, and y spans ID1 to ID1_Max.
                        Dim ID1_Max As Integer = 2 * tThep.E_nCx + tThep.F_nCy - 1 - ID1
                        Dim ID2_Max As Integer = 2 * tThep.E_nCx + tThep.F_nCy - 1 - ID2
                        d_Org_xStart = Start_X_Origin + Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID1, 30).A_X * Ty_Le_Ve
                        d_Org_xEnd = Start_X_Origin + Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID2, 30).A_X * Ty_Le_Ve
                        d_Org_yStart = Start_Y_Origin - Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID1, 30).B_Y * Ty_Le_Ve
                        d_Org_yEnd = Start_Y_Origin - Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID1_Max, 30).B_Y * Ty_Le_Ve

                        ' Type 1 is a closed hoop: two vertical legs pushed outward by
                        ' Offset_End_Stirrup, with quarter arcs at the four corners. Any type
                        ' other than 1 or 2 draws nothing.
                        Select Case .B_Type
                            Case 1
                                Add_Line(bm, d_Org_xStart - Offset_End_Stirrup, d_Org_yStart, d_Org_xStart - Offset_End_Stirrup, d_Org_yEnd, New Pen(MainColor, 4))
                                Add_Line(bm, d_Org_xEnd + Offset_End_Stirrup, d_Org_yStart, d_Org_xEnd + Offset_End_Stirrup, d_Org_yEnd, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xStart, d_Org_yStart, Offset_End_Stirrup, 180, 90, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xStart, d_Org_yEnd, Offset_End_Stirrup, 90, 90, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xEnd, d_Org_yStart, Offset_End_Stirrup, 270, 90, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xEnd, d_Org_yEnd, Offset_End_Stirrup, 0, 90, New Pen(MainColor, 4))
                            ' Type 2 is a single leg with half arcs at both ends and 15-pixel
                            ' tails on the opposite side.
                            Case 2
                                Add_Line(bm, d_Org_xStart + Offset_End_Stirrup, d_Org_yStart, d_Org_xStart + Offset_End_Stirrup, d_Org_yEnd, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xStart, d_Org_yStart, Offset_End_Stirrup, 180, 180, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xStart, d_Org_yEnd, Offset_End_Stirrup, 0, 180, New Pen(MainColor, 4))
                                Add_Line(bm, d_Org_xStart - Offset_End_Stirrup, d_Org_yStart, d_Org_xStart - Offset_End_Stirrup, d_Org_yStart + 15, New Pen(MainColor, 4))
                                Add_Line(bm, d_Org_xStart - Offset_End_Stirrup, d_Org_yEnd, d_Org_xStart - Offset_End_Stirrup, d_Org_yEnd - 15, New Pen(MainColor, 4))
                        End Select
                    End With
                Next i
                'Vẽ đai theo phương Y!
                For K = 1 To .H_Sub_Ny
                    With Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, K)
                        ' Y-direction IDs are shifted by E_nCx − 1 to start counting along the
                        ' side. With E_nCx = 4 and C_Bar_ID_1 = 2, ID1 is 5.
                        Dim ID1 As Integer = .C_Bar_ID_1 + tThep.E_nCx - 1
                        Dim ID2 As Integer = .D_Bar_ID_2 + tThep.E_nCx - 1
                        ' Paired index on the other side: −2 + 8 + 6 − 2 = 10 for the same case. x
                        ' spans bars ID1_Max to ID1, and y spans ID1 to ID2.
                        Dim ID1_Max As Integer = -.C_Bar_ID_1 + 2 * tThep.E_nCx + 2 * tThep.F_nCy - 2
                        Dim ID2_Max As Integer = -.D_Bar_ID_2 + 2 * tThep.E_nCx + 2 * tThep.F_nCy - 2

                        d_Org_xStart = Start_X_Origin + Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID1_Max, 30).A_X * Ty_Le_Ve
                        d_Org_xEnd = Start_X_Origin + Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID1, 30).A_X * Ty_Le_Ve
                        d_Org_yStart = Start_Y_Origin - Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID1, 30).B_Y * Ty_Le_Ve
                        d_Org_yEnd = Start_Y_Origin - Return_SNode_Position_by_ID(Col_ID, GStory_ID, ID2, 30).B_Y * Ty_Le_Ve

                        ' The same two shapes as the x direction, rotated. Type 1 has two
                        ' horizontal legs plus four corner arcs; type 2 has one leg with half arcs
                        ' and 15-pixel tails.
                        Select Case .B_Type
                            Case 1
                                Add_Line(bm, d_Org_xStart, d_Org_yStart - Offset_End_Stirrup, d_Org_xEnd, d_Org_yStart - Offset_End_Stirrup, New Pen(MainColor, 4))
                                Add_Line(bm, d_Org_xStart, d_Org_yEnd + Offset_End_Stirrup, d_Org_xEnd, d_Org_yEnd + Offset_End_Stirrup, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xStart, d_Org_yStart, Offset_End_Stirrup, 180, 90, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xStart, d_Org_yEnd, Offset_End_Stirrup, 90, 90, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xEnd, d_Org_yStart, Offset_End_Stirrup, 270, 90, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xEnd, d_Org_yEnd, Offset_End_Stirrup, 0, 90, New Pen(MainColor, 4))
                            Case 2
                                Add_Line(bm, d_Org_xStart, d_Org_yStart + Offset_End_Stirrup, d_Org_xEnd, d_Org_yStart + Offset_End_Stirrup, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xStart, d_Org_yStart, Offset_End_Stirrup, 90, 180, New Pen(MainColor, 4))
                                Add_Arc(bm, d_Org_xEnd, d_Org_yStart, Offset_End_Stirrup, 270, 180, New Pen(MainColor, 4))
                                Add_Line(bm, d_Org_xStart, d_Org_yStart - Offset_End_Stirrup, d_Org_xStart + 15, d_Org_yStart - Offset_End_Stirrup, New Pen(MainColor, 4))
                                Add_Line(bm, d_Org_xEnd, d_Org_yStart - Offset_End_Stirrup, d_Org_xEnd - 15, d_Org_yStart - Offset_End_Stirrup, New Pen(MainColor, 4))
                        End Select
                    End With
                Next K
            End With
        End If
    End Sub
#End Region
End Module
End Namespace
