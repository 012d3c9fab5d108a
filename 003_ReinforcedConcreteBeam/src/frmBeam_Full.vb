''' <summary>
''' Editor of a beam of several spans. The tabs follow SYS_Tab_Section (1 span ... 10 general
''' info); each change of a field is written back at once into the span, support, bar and
''' stirrup lists of molSYS_VAR, which Beam_Full_Save stores.
''' </summary>
Public Class frmBeam_Full

    Private Sub frmBeam_Full_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then Exit Sub
        SYS_Load_File_Status = True
        txtGEI_Name.Text = Trim(General_Info.A_Label)
        txtGEI_Quantity.Text = General_Info.C_Quantity
        SYS_Load_File_Status = False
    End Sub

    Private Sub tabMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabMain.SelectedIndexChanged
        SYS_Tab_Section = tabMain.SelectedIndex + 1
        Select Case SYS_Tab_Section
            Case SYS_ID_TAB_SECTION_01_GEOMETRY : Return_Span_Info(SYS_Current_Span)
            Case SYS_ID_TAB_SECTION_02_SLAB : Return_Slab_Info(SYS_Current_Span)
            Case SYS_ID_TAB_SECTION_03_SUPPORT : Return_Support_Info(SYS_Current_Support)
            Case SYS_ID_TAB_SECTION_04_BAR_MAIN_BOT
                ReList_MBB_Bar() : ReList_MBB_SNode() : butMBB_Add.Enabled = True
            Case SYS_ID_TAB_SECTION_05_BAR_ADD_BOT
                ReList_ABB_Bar() : cboABB_Loc.SelectedIndex = -1 : cboABB_Loc.SelectedIndex = 0 : butABB_Add.Enabled = True
            Case SYS_ID_TAB_SECTION_06_BAR_MAIN_TOP
                ReList_MTB_Bar() : ReList_MTB_SNode() : butMTB_Add.Enabled = True
            Case SYS_ID_TAB_SECTION_07_BAR_ADD_TOP
                ReList_ATB_Bar() : cboATB_Loc.SelectedIndex = -1 : cboATB_Loc.SelectedIndex = 0 : butATB_Add.Enabled = True
            Case SYS_ID_TAB_SECTION_08_STIRRUP : Return_Stirrup_Info(SYS_Current_Span)
            Case SYS_ID_TAB_SECTION_09_SUB_POINT : ReList_SubPoint(SYS_Current_Span)
        End Select
        Draw_Model()
    End Sub

    ' Picks the span (or, on the support tab, the nearest support) under the mouse.
    Private Sub picModel_MouseClick(sender As Object, e As MouseEventArgs) Handles picModel.MouseClick
        If Span_Num = 0 Then Exit Sub
        Dim Best As Integer = 0
        For i = 0 To Span_Num
            If Math.Abs(e.X - Design_Doi_Toa_Do_X(X_Node(i))) < Math.Abs(e.X - Design_Doi_Toa_Do_X(X_Node(Best))) Then Best = i
        Next
        If SYS_Tab_Section = SYS_ID_TAB_SECTION_03_SUPPORT Then
            SYS_Current_Support = Best
        Else
            Dim i As Integer
            For i = 1 To Span_Num
                If e.X < Design_Doi_Toa_Do_X(X_Node(i)) Then Exit For
            Next
            SYS_Current_Span = Math.Min(i, Span_Num)
        End If
        tabMain_SelectedIndexChanged(sender, e)
    End Sub

    ' A new count of spans gives the new spans and supports default values and clears the bars,
    ' whose nodes may no longer fit.
    Private Sub txtSPAN_Quantity_TextChanged(sender As Object, e As EventArgs) Handles txtSPAN_Quantity.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        Dim n As Integer = Val(txtSPAN_Quantity.Text)
        If n < 1 Or n >= Span_List.Length - 1 Then Exit Sub
        Span_Num = n
        Bar_Main_Bottom_Num = 0 : Bar_Add_Bottom_Num = 0 : Bar_Main_Top_Num = 0 : Bar_Add_Top_Num = 0
        Dim B As Decimal = If(Span_List(1).B_Section.A_B > 0, Span_List(1).B_Section.A_B, 220)
        Dim H As Decimal = If(Span_List(1).B_Section.B_H > 0, Span_List(1).B_Section.B_H, 400)
        For i = 1 To Span_Num
            With Span_List(i)
                If .A_Lenght = 0 Then .A_Lenght = 3900
                If .B_Section.A_B = 0 Then .B_Section.A_B = B : .B_Section.C_Dx = B / 2
                If .B_Section.B_H = 0 Then .B_Section.B_H = H
                .E_BarCapacity_ID = Return_BarCapacity_ID_by_B(.B_Section.A_B)
            End With
            With Stirrup_List(i)
                If .B_Fi = 0 Then
                    .B_Fi = SYS_Config_Parameter.A_Stirrup_Fi
                    .C_Distr_Type = SYS_ID_STIRRUP_PHANBO_02_14
                    .D_A1 = SYS_Config_Parameter.E_Stirrup_Phan_bo_14_A1
                    .E_A2 = SYS_Config_Parameter.F_Stirrup_Phan_bo_14_A2
                    .F_Type_ID = SYS_ID_STIRRUP_TYPE_05_DAI_DON
                End If
            End With
        Next
        For i = 0 To Span_Num
            With Support_List(i)
                If .A_Type = 0 Then
                    .A_Type = SYS_ID_SUPPORT_TYPE_01_COLUMN
                    .B_Section.A_B = B : .B_Section.C_Dx = B / 2 : .B_Section.B_H = 300
                End If
            End With
        Next
        If SYS_Current_Span > Span_Num Then SYS_Current_Span = Span_Num
        If SYS_Current_Support > Span_Num Then SYS_Current_Support = Span_Num
        tabMain_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub txtSPAN_TextChanged(sender As Object, e As EventArgs) Handles txtSPAN_L.TextChanged, txtSPAN_B.TextChanged, txtSPAN_H.TextChanged, txtSPAN_Dx.TextChanged, txtSPAN_Dy.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With Span_List(SYS_Current_Span)
            .A_Lenght = Val(txtSPAN_L.Text)
            .B_Section.A_B = Val(txtSPAN_B.Text)
            .B_Section.B_H = Val(txtSPAN_H.Text)
            .B_Section.C_Dx = Val(txtSPAN_Dx.Text)
            .B_Section.D_Dy = Val(txtSPAN_Dy.Text)
            .E_BarCapacity_ID = Return_BarCapacity_ID_by_B(.B_Section.A_B)
        End With
        Draw_Model()
    End Sub

    ' Slab type index: 0 both sides, 1 left only, 2 right only, 3 none.
    Private Sub cboSLAB_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSLAB_Type.SelectedIndexChanged, txtSLAB_Hf1.TextChanged, txtSLAB_Cf1.TextChanged, txtSLAB_Hf2.TextChanged, txtSLAB_Cf2.TextChanged
        If SYS_Load_File_Status = True Or cboSLAB_Type.SelectedIndex < 0 Then Exit Sub
        With Span_List(SYS_Current_Span).C_Slab
            .A_Left.A_Enable = (cboSLAB_Type.SelectedIndex = 0 Or cboSLAB_Type.SelectedIndex = 1)
            .B_Right.A_Enable = (cboSLAB_Type.SelectedIndex = 0 Or cboSLAB_Type.SelectedIndex = 2)
            .A_Left.B_Hf = Val(txtSLAB_Hf1.Text) : .A_Left.C_Cf = Val(txtSLAB_Cf1.Text)
            .B_Right.B_Hf = Val(txtSLAB_Hf2.Text) : .B_Right.C_Cf = Val(txtSLAB_Cf2.Text)
        End With
        If sender Is cboSLAB_Type Then Return_Slab_Info(SYS_Current_Span)
    End Sub

    Private Sub SUP_Changed(sender As Object, e As EventArgs) Handles cboSUP_Type.SelectedIndexChanged, txtSUP_Cx.TextChanged, txtSUP_Dx.TextChanged, txtSUP_H.TextChanged, chkSUP_HasTypical.CheckedChanged, txtSUP_Stirrup_Num.TextChanged, txtSUP_Axis_Label.TextChanged, txtSUP_Axis_Label_Pre.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With Support_List(SYS_Current_Support)
            If cboSUP_Type.SelectedIndex >= 0 Then .A_Type = Return_Support_ID_by_Name(cboSUP_Type.SelectedItem)
            .B_Section.A_B = Val(txtSUP_Cx.Text)
            .B_Section.C_Dx = Val(txtSUP_Dx.Text)
            .B_Section.B_H = Val(txtSUP_H.Text)
            .D_Has_Stirrup_Typical = chkSUP_HasTypical.Checked
            .E_Stirrup_Typical_Num = Val(txtSUP_Stirrup_Num.Text)
            .C_Axis_Label.A_Axis_Label = txtSUP_Axis_Label_Pre.Text & txtSUP_Axis_Label.Text
            .C_Axis_Label.B_Enable = (.C_Axis_Label.A_Axis_Label <> "")
        End With
        Draw_Model()
    End Sub

    ' --- Main bars (bottom and top): start node -> end nodes and counts; Add appends the bar.
    Private Sub cboMBB_SNode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMBB_SNode.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboMBB_SNode.SelectedIndex < 0 Then Exit Sub
        ReList_MBB_ENode(cboMBB_SNode.SelectedItem)
        ReList_MBB_Quantity(cboMBB_SNode.SelectedItem)
    End Sub

    Private Sub cboMTB_SNode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMTB_SNode.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboMTB_SNode.SelectedIndex < 0 Then Exit Sub
        ReList_MTB_ENode(cboMTB_SNode.SelectedItem)
        ReList_MTB_Quantity(cboMTB_SNode.SelectedItem)
    End Sub

    Private Sub butMBB_Add_Click(sender As Object, e As EventArgs) Handles butMBB_Add.Click
        If cboMBB_Fi.SelectedIndex < 0 Or cboMBB_ENode.SelectedIndex < 0 Or cboMBB_Quantity.SelectedIndex < 0 Then Exit Sub
        Bar_Main_Bottom_Num += 1
        Bar_Main_Bottom_List(Bar_Main_Bottom_Num) = Main_Bar(Bar_Main_Bottom_Num, cboMBB_Fi, cboMBB_SNode, cboMBB_ENode, cboMBB_Quantity)
        ReList_MBB_Bar()
        ReList_MBB_SNode()
        Draw_Model()
    End Sub

    Private Sub butMTB_Add_Click(sender As Object, e As EventArgs) Handles butMTB_Add.Click
        If cboMTB_Fi.SelectedIndex < 0 Or cboMTB_ENode.SelectedIndex < 0 Or cboMTB_Quantity.SelectedIndex < 0 Then Exit Sub
        Bar_Main_Top_Num += 1
        Bar_Main_Top_List(Bar_Main_Top_Num) = Main_Bar(Bar_Main_Top_Num, cboMTB_Fi, cboMTB_SNode, cboMTB_ENode, cboMTB_Quantity)
        ReList_MTB_Bar()
        ReList_MTB_SNode()
        Draw_Model()
    End Sub

    Private Sub lstMBB_Bar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstMBB_Bar.SelectedIndexChanged
        If lstMBB_Bar.SelectedIndex >= 0 Then Select_Bar_Main_Bottom(lstMBB_Bar.SelectedIndex + 1)
    End Sub

    Private Sub lstMTB_Bar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstMTB_Bar.SelectedIndexChanged
        If lstMTB_Bar.SelectedIndex >= 0 Then Select_Bar_Main_Top(lstMTB_Bar.SelectedIndex + 1)
    End Sub

    ' --- Added bottom bars: layer -> start node -> end node and count.
    Private Sub cboABB_Loc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboABB_Loc.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboABB_Loc.SelectedIndex < 0 Then Exit Sub
        ReList_ABB_SType_EType(cboABB_Loc.SelectedItem)
        ReList_ABB_SNode(cboABB_Loc.SelectedItem)
    End Sub

    Private Sub cboABB_SNode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboABB_SNode.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboABB_SNode.SelectedIndex < 0 Then Exit Sub
        ReList_ABB_ENode(cboABB_Loc.SelectedItem, cboABB_SNode.SelectedItem)
        ReList_ABB_Quantity(cboABB_Loc.SelectedItem, cboABB_SNode.SelectedItem)
    End Sub

    ' --- Added top bars: layer -> start node -> start type -> end node -> end type -> count.
    Private Sub cboATB_Loc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboATB_Loc.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboATB_Loc.SelectedIndex < 0 Then Exit Sub
        ReList_ATB_SNode(cboATB_Loc.SelectedItem)
    End Sub

    Private Sub cboATB_SNode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboATB_SNode.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboATB_SNode.SelectedIndex < 0 Then Exit Sub
        ReList_ATB_SType(cboATB_Loc.SelectedItem, cboATB_SNode.SelectedItem)
    End Sub

    Private Sub cboATB_SType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboATB_SType.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboATB_SType.SelectedIndex < 0 Then Exit Sub
        ReList_ATB_ENode(cboATB_Loc.SelectedItem, cboATB_SNode.SelectedItem, cboATB_SType.SelectedItem)
    End Sub

    Private Sub cboATB_ENode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboATB_ENode.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboATB_ENode.SelectedIndex < 0 Then Exit Sub
        ReList_ATB_EType(cboATB_Loc.SelectedItem, cboATB_SNode.SelectedItem, cboATB_SType.SelectedItem, cboATB_ENode.SelectedItem)
    End Sub

    Private Sub cboATB_EType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboATB_EType.SelectedIndexChanged
        If SYS_Load_File_Status = True Or cboATB_EType.SelectedIndex < 0 Then Exit Sub
        ReList_ATB_Quantity(cboATB_Loc.SelectedItem, cboATB_SNode.SelectedItem, cboATB_SType.SelectedItem, cboATB_ENode.SelectedItem, cboATB_EType.SelectedItem)
    End Sub

    Private Sub butABB_Add_Click(sender As Object, e As EventArgs) Handles butABB_Add.Click
        If cboABB_Fi.SelectedIndex < 0 Or cboABB_ENode.SelectedIndex < 0 Or cboABB_Quantity.SelectedIndex < 0 Then Exit Sub
        Bar_Add_Bottom_Num += 1
        Bar_Add_Bottom_List(Bar_Add_Bottom_Num) = Add_Bar(Bar_Add_Bottom_Num, cboABB_Fi, cboABB_Quantity, cboABB_Loc, cboABB_SNode, cboABB_SType, cboABB_ENode, cboABB_EType)
        ReList_ABB_Bar()
        ReList_ABB_SNode(cboABB_Loc.SelectedItem)
        Draw_Model()
    End Sub

    Private Sub butATB_Add_Click(sender As Object, e As EventArgs) Handles butATB_Add.Click
        If cboATB_Fi.SelectedIndex < 0 Or cboATB_EType.SelectedIndex < 0 Or cboATB_Quantity.SelectedIndex < 0 Then Exit Sub
        Bar_Add_Top_Num += 1
        Bar_Add_Top_List(Bar_Add_Top_Num) = Add_Bar(Bar_Add_Top_Num, cboATB_Fi, cboATB_Quantity, cboATB_Loc, cboATB_SNode, cboATB_SType, cboATB_ENode, cboATB_EType)
        ReList_ATB_Bar()
        ReList_ATB_SNode(cboATB_Loc.SelectedItem)
        Draw_Model()
    End Sub

    Private Sub lstABB_Bar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstABB_Bar.SelectedIndexChanged
        If lstABB_Bar.SelectedIndex >= 0 Then Select_Bar_Add_Bottom(lstABB_Bar.SelectedIndex + 1)
    End Sub

    Private Sub lstATB_Bar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstATB_Bar.SelectedIndexChanged
        If lstATB_Bar.SelectedIndex >= 0 Then Select_Bar_Add_Top(lstATB_Bar.SelectedIndex + 1)
    End Sub

    ' A bar as chosen in the combos of its tab.
    Private Function Main_Bar(Label As Integer, Fi As ComboBox, SNode As ComboBox, ENode As ComboBox, Quantity As ComboBox) As Bar_Main_Info
        Main_Bar.A_Label = Label
        Main_Bar.B_Fi = Fi.SelectedItem
        Main_Bar.C_Quantity = Quantity.SelectedItem
        Main_Bar.D_SNode = SNode.SelectedItem
        Main_Bar.E_ENode = ENode.SelectedItem
    End Function

    Private Function Add_Bar(Label As Integer, Fi As ComboBox, Quantity As ComboBox, Loc As ComboBox, SNode As ComboBox, SType As ComboBox, ENode As ComboBox, EType As ComboBox) As Bar_Add_Info
        Add_Bar.A_Label = Label
        Add_Bar.B_Fi = Fi.SelectedItem
        Add_Bar.C_Quantity = Quantity.SelectedItem
        Add_Bar.D_Loc = Loc.SelectedItem
        Add_Bar.E_SNode = SNode.SelectedItem
        Add_Bar.F_SType = SType.SelectedItem
        Add_Bar.G_ENode = ENode.SelectedItem
        Add_Bar.H_EType = EType.SelectedItem
    End Function

    ' --- Stirrups of the current span.
    Private Sub STI_Changed(sender As Object, e As EventArgs) Handles cboSTI_Fi.SelectedIndexChanged, cboSTI_Distr_Type.SelectedIndexChanged, txtSTI_A1.TextChanged, txtSTI_A2.TextChanged, cboSTI_Type.SelectedIndexChanged
        If SYS_Load_File_Status = True Then Exit Sub
        With Stirrup_List(SYS_Current_Span)
            If cboSTI_Fi.SelectedIndex >= 0 Then .B_Fi = cboSTI_Fi.SelectedItem
            If cboSTI_Distr_Type.SelectedIndex >= 0 Then .C_Distr_Type = Return_STI_Distr_Type_ID_by_Name(cboSTI_Distr_Type.SelectedItem)
            .D_A1 = Val(txtSTI_A1.Text)
            .E_A2 = Val(txtSTI_A2.Text)
            If cboSTI_Type.SelectedIndex >= 0 Then .F_Type_ID = Return_STI_TYPE_ID_by_Name(cboSTI_Type.SelectedItem)
        End With
    End Sub

    ' --- Sub points of the current span.
    Private Sub lstSUB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSUB.SelectedIndexChanged
        If lstSUB.SelectedIndex >= 0 Then Return_SubPoint_Info(lstSUB.SelectedIndex + 1)
    End Sub

    Private Sub SUB_Changed(sender As Object, e As EventArgs) Handles chkSUB_Type_Beam.CheckedChanged, chkSUB_Type_Pilar.CheckedChanged, chkSUB_Type_Stirrup.CheckedChanged, chkSUB_Type_Hungbar.CheckedChanged, txtSUB_X.TextChanged, txtSUB_Cx.TextChanged, txtSUB_Dx.TextChanged, txtSUB_H.TextChanged, chkSUB_HasTypical.CheckedChanged, txtSUB_Bar_Num.TextChanged, cboSUB_Bar_Fi.SelectedIndexChanged
        Form_Control_SUB_Type()
        Form_Control_SUB_Typical_Type()
        If SYS_Load_File_Status = True Or lstSUB.SelectedIndex < 0 Then Exit Sub
        With SubPoint_List(SYS_Current_Span, lstSUB.SelectedIndex + 1)
            .A_Type = If(chkSUB_Type_Beam.Checked, 1, 2)
            .B_X = Val(txtSUB_X.Text)
            .C_Section.A_B = Val(txtSUB_Cx.Text)
            .C_Section.C_Dx = Val(txtSUB_Dx.Text)
            .C_Section.B_H = Val(txtSUB_H.Text)
            .D_Has_Typical = chkSUB_HasTypical.Checked
            .E_Typical_Type = If(chkSUB_Type_Stirrup.Checked, 1, 2)
            .F_Bar_Num = Val(txtSUB_Bar_Num.Text)
            If cboSUB_Bar_Fi.SelectedIndex >= 0 Then .G_Bar_Fi = cboSUB_Bar_Fi.SelectedItem
        End With
    End Sub

    ' --- General info.
    Private Sub txtGEI_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_Name.TextChanged, txtGEI_Quantity.TextChanged
        If SYS_Load_File_Status = True Then Exit Sub
        General_Info.A_Label = txtGEI_Name.Text
        General_Info.C_Quantity = Val(txtGEI_Quantity.Text)
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Dim Done As Boolean
        Check_Save_False(Done)
        If Done = False Then Exit Sub
        Beam_Full_Save(Done)
        If Done = True Then Me.Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub
End Class
