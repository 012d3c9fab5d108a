' A Windows Forms screen for sizing reinforced-concrete members. Two combo boxes turn a concrete
' grade and a steel group into fixed strength values, which are written to the shared SYS_MAT_
' variables and the labels; the beam buttons, or Enter in a beam input, then hand off to
' CAL_Beam_Type or CAL_Beam2_Type. A second area derives trial beam dimensions from span and
' depth, plus an equivalent width for a changed depth, and recomputes on each edit. A third area
' sizes a column: it turns load, safety factor and tributary area into a total load and a required
' area, then splits that area into two sides whose TextChanged handlers recompute each other. Load
' picks default selections, and those selections fire the handlers that fill the derived boxes.
Imports System.Math
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each case sets three shared strengths and the matching label texts. The label numbers are
    ''' separate literals, so a changed value must be edited in both places. SelectedItem is an
    ''' Object compared against strings, and an item that matches no case keeps the previous values
    ''' and labels, though Relist_MAT_Info still runs.
    ''' </summary>
    Private Sub cboCapDoBen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCapDoBen.SelectedIndexChanged
        Select Case cboCapDoBen.SelectedItem
            Case "B15"
                SYS_MAT_Rb = 8.5
                SYS_MAT_Rbt = 0.75
                SYS_MAT_Eb = 23000
                lbl2.Text = "- Cường độ chịu nén bê tông là: 8.5 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 0.75 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 23000 MPa"
            Case "B20"
                SYS_MAT_Rb = 11.5
                SYS_MAT_Rbt = 0.9
                SYS_MAT_Eb = 27000
                lbl2.Text = "- Cường độ chịu nén bê tông là: 11.5 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 0.9 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 27000 MPa"
            Case "B22.5"
                SYS_MAT_Rb = 13
                SYS_MAT_Rbt = 1
                SYS_MAT_Eb = 28500
                lbl2.Text = "- Cường độ chịu nén bê tông là: 13 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 1 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 28500 MPa"
            Case "B25"
                SYS_MAT_Rb = 14.5
                SYS_MAT_Rbt = 1.05
                SYS_MAT_Eb = 30000
                lbl2.Text = "- Cường độ chịu nén bê tông là: 14.5 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 1.05 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 30000 MPa"
            Case "B30"
                SYS_MAT_Rb = 17
                SYS_MAT_Rbt = 1.2
                SYS_MAT_Eb = 32500
                lbl2.Text = "- Cường độ chịu nén bê tông là: 17 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 1.2 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 32500 MPa"
            Case "B35"
                SYS_MAT_Rb = 19.5
                SYS_MAT_Rbt = 1.3
                SYS_MAT_Eb = 34500
                lbl2.Text = "- Cường độ chịu nén bê tông là: 19.5 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 1.3 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 34500 MPa"
            Case "B40"
                SYS_MAT_Rb = 22
                SYS_MAT_Rbt = 1.4
                SYS_MAT_Eb = 36000
                lbl2.Text = "- Cường độ chịu nén bê tông là: 22 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 1.4 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 36000 MPa"
            Case "B45"
                SYS_MAT_Rb = 25
                SYS_MAT_Rbt = 1.45
                SYS_MAT_Eb = 37500
                lbl2.Text = "- Cường độ chịu nén bê tông là: 25 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 1.45 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 37500 MPa"
            Case "B50"
                SYS_MAT_Rb = 27.5
                SYS_MAT_Rbt = 1.55
                SYS_MAT_Eb = 39000
                lbl2.Text = "- Cường độ chịu nén bê tông là: 27.5 MPa"
                lbl1.Text = "- Cường độ chịu kéo của BT: 1.55 MPa"
                lbl3.Text = "- Mô dun đàn hồi của Bê tông: 39000 MPa"
        End Select
        Relist_MAT_Info()

    End Sub

    ''' <summary>
    ''' Each group sets tensile strength Rs and compressive strength Rsc. They are equal for the
    ''' first three groups and differ only for A-IV and RD500. An unmatched item keeps the previous
    ''' values and still triggers Relist_MAT_Info.
    ''' </summary>
    Private Sub cboNhomThep_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNhomThep.SelectedIndexChanged
        Select Case cboNhomThep.SelectedItem
            Case "A-I"
                SYS_MAT_Rs = 225
                SYS_MAT_Rsc = 225
                lbl4.Text = "- Cường độ chịu kéo thép là: 225 MPa"
                lbl5.Text = "- Cường độ chịu nén thép là: 225 MPa"
            Case "A-II"
                SYS_MAT_Rs = 280
                SYS_MAT_Rsc = 280
                lbl4.Text = "- Cường độ chịu kéo thép là: 280 MPa"
                lbl5.Text = "- Cường độ chịu nén thép là: 280 MPa"
            Case "A-III"
                SYS_MAT_Rs = 365
                SYS_MAT_Rsc = 365
                lbl4.Text = "- Cường độ chịu kéo thép là: 365 MPa"
                lbl5.Text = "- Cường độ chịu nén thép là: 365 MPa"
            Case "A-IV"
                SYS_MAT_Rs = 510
                SYS_MAT_Rsc = 400
                lbl4.Text = "- Cường độ chịu kéo thép là: 510 MPa"
                lbl5.Text = "- Cường độ chịu nén thép là: 400 MPa"
            Case "RD500"
                SYS_MAT_Rs = 434
                SYS_MAT_Rsc = 400
                lbl4.Text = "- Cường độ chịu kéo thép là: 434 MPa"
                lbl5.Text = "- Cường độ chịu nén thép là: 400 MPa"
        End Select
        Relist_MAT_Info()
    End Sub
    ''' <summary>
    ''' Setting SelectedIndex raises SelectedIndexChanged whenever the index changes, so these lines
    ''' also fill the material values, the beam ratio boxes and the column estimate. cob_Loai_Dam
    ''' goes first so that the ratio divisors exist before the other areas use them.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cob_Loai_Dam.SelectedIndex = 0
        cob_cap_do_ben_bt.SelectedIndex = 0
        cboCapDoBen.SelectedIndex = 3
        cboNhomThep.SelectedIndex = 2
        ' The items are appended and index 1 selects the second entry in the list, which shows the
        ' matching picture through cboBeamType_SelectedIndexChanged.
        cboBeamType.Items.Add(SYS_TEXT_BEAM_TYPE_01_NGAM)
        cboBeamType.Items.Add(SYS_TEXT_BEAM_TYPE_02_KHOP)
        cboBeamType.Items.Add(SYS_TEXT_BEAM_TYPE_03_CONGXON)
        cboBeamType.SelectedIndex = 1

    End Sub

    Private Sub btn_Tinh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Tinh.Click
        CAL_Beam_Type()
    End Sub

    ''' <summary>
    ''' Enter in this and the following input boxes runs the same calculation as the button. The
    ''' KeyEventArgs is passed on as a plain EventArgs, which btn_Tinh_Click never reads.
    ''' </summary>
    Private Sub txtBEAM_B_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBEAM_B.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    Private Sub txtBEAM_H_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBEAM_H.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    Private Sub txtBEAM_Ld_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBEAM_Ld.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub



    Private Sub txt_Ls1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    Private Sub txt_Ls2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    Private Sub txtBEAM_Hs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBEAM_Hs.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    Private Sub txtBEAM_qs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBEAM_qs.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    Private Sub txtBEAM_qt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBEAM_qt.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    Private Sub txtBEAM_k_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBEAM_k.KeyDown
        If e.KeyCode = Keys.Enter Then
            btn_Tinh_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Opens frmTra_thep modally, so this form waits until the table is closed; Button1 opens the
    ''' same dialog.
    ''' </summary>
    Private Sub btn_bang_tra_thep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_bang_tra_thep.Click
        frmTra_thep.ShowDialog()
    End Sub


    ''' <summary>
    ''' The choice rests on the displayed text matching one of three literal captions. Text that
    ''' matches none of them leaves the current picture visibility as it is.
    ''' </summary>
    Private Sub cboBeamType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBeamType.SelectedIndexChanged
        If cboBeamType.Text = "Dầm 2 đầu ngàm" Then
            pic_2_goi.Visible = False
            pic_1_ngam.Visible = False
            pic_2_ngam.Visible = True
        ElseIf cboBeamType.Text = "Dầm 2 đầu khớp" Then
            pic_2_goi.Visible = True
            pic_1_ngam.Visible = False
            pic_2_ngam.Visible = False
        ElseIf cboBeamType.Text = "Dầm console" Then
            pic_2_goi.Visible = False
            pic_1_ngam.Visible = True
            pic_2_ngam.Visible = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        CAL_Beam2_Type()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        frmTra_thep.ShowDialog()
    End Sub

    ''' <summary>
    ''' A change of beam kind rewrites the preset divisors and ratios through Tinh_Dien_tich_Dam.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cob_Loai_Dam.SelectedIndexChanged
        Tinh_Dien_tich_Dam()
    End Sub

    ''' <summary>
    ''' Uses the variant that keeps whatever divisors and ratios the user typed. The TextChanged
    ''' path, by contrast, resets them on every edit.
    ''' </summary>
    Private Sub btn_Tinh_BH_Dam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Tinh_BH_Dam.Click
        Tinh_Dien_tich_Dam1()
    End Sub

    ''' <summary>
    ''' This recomputes on every keystroke, so a height box can be briefly empty. txt_Bdb has no
    ''' handler, so writing the result does not re-enter this code.
    ''' </summary>
    Private Sub txt_Ldam_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Ldam.TextChanged
        Tinh_Dien_tich_Dam()
    End Sub

    Private Sub txt_Hd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Hd.TextChanged
        Tinh_Dien_tich_Dam()
    End Sub

    Private Sub txt_Bd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Bd.TextChanged
        Tinh_Dien_tich_Dam()
    End Sub

    Private Sub txt_Hdb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Hdb.TextChanged
        Tinh_Dien_tich_Dam()
    End Sub

    ''' <summary>
    ''' Fills the ratio boxes with presets chosen by beam kind, then derives span fractions, width
    ''' bounds from depth and the equivalent width, each rounded to a whole number.
    ''' </summary>
    Sub Tinh_Dien_tich_Dam()

        ' Val accepts only '.' as the decimal separator in any culture, stops at the first
        ' character it cannot parse and returns 0 for an empty box. This is why the presets are
        ' written as "0.3" and "0.5".
        Dim Ldam As Decimal = Val(txt_Ldam.Text)
        Dim Hd As Decimal = Val(txt_Hd.Text)
        Dim Bd As Decimal = Val(txt_Bd.Text)
        Dim Hdb As Decimal = Val(txt_Hdb.Text)
        Dim Bdb As Decimal = Val(txt_Bdb.Text)

        ' An index other than 0 or 1 leaves the divisors and ratios that are already in the boxes.
        If cob_Loai_Dam.SelectedIndex = 0 Then
            txt_L1.Text = 10
            txt_L2.Text = 15
            txt_B1.Text = "0.3"
            txt_B2.Text = "0.5"
        ElseIf cob_Loai_Dam.SelectedIndex = 1 Then
            txt_L1.Text = 15
            txt_L2.Text = 20
            txt_B1.Text = "0.3"
            txt_B2.Text = "0.5"
        End If
        ' Example with index 0, Ldam 6000 and Hd 500: L11 = 6000/10 = 600, L22 = 6000/15 = 400,
        ' B11 = 500×0.3 = 150 and B22 = 500×0.5 = 250. Math.Round with zero digits rounds a
        ' midpoint to the even neighbour, so 2.5 gives 2.
        txt_L11.Text = Math.Round(Ldam / Val(txt_L1.Text), 0)
        txt_L22.Text = Math.Round(Ldam / Val(txt_L2.Text), 0)
        txt_B11.Text = Math.Round(Hd * Val(txt_B1.Text), 0)
        txt_B22.Text = Math.Round(Hd * Val(txt_B2.Text), 0)
        ' Equivalent width keeps b·h³ constant, so a section of height Hd and width Bd has the
        ' same stiffness as one of height Hdb and width Bdb. Example: Hd 500, Bd 200, Hdb 400
        ' gives 200 × 500³ / 400³ = 390.6, shown as 391. An empty or zero Hdb gives 0.
        txt_Bdb.Text = If(Hdb = 0, 0, Math.Round(Hd * Hd * Hd * (Bd / (Hdb * Hdb * Hdb)), 0))

    End Sub

    ''' <summary>
    ''' Same derivation as Tinh_Dien_tich_Dam without the preset step, so divisors and ratios edited
    ''' by hand take effect.
    ''' </summary>
    Sub Tinh_Dien_tich_Dam1()

        Dim Ldam As Decimal = Val(txt_Ldam.Text)
        Dim Hd As Decimal = Val(txt_Hd.Text)
        Dim Bd As Decimal = Val(txt_Bd.Text)
        Dim Hdb As Decimal = Val(txt_Hdb.Text)
        Dim Bdb As Decimal = Val(txt_Bdb.Text)
        txt_L11.Text = Math.Round(Ldam / Val(txt_L1.Text), 0)
        txt_L22.Text = Math.Round(Ldam / Val(txt_L2.Text), 0)
        txt_B11.Text = Math.Round(Hd * Val(txt_B1.Text), 0)
        txt_B22.Text = Math.Round(Hd * Val(txt_B2.Text), 0)
        ' The Hdb check is needed because this expression is Decimal arithmetic, where dividing by
        ' zero throws rather than giving infinity.
        txt_Bdb.Text = If(Hdb = 0, 0, Math.Round(Hd * Hd * Hd * (Bd / (Hdb * Hdb * Hdb)), 0))

    End Sub

    ''' <summary>
    ''' Writes the compressive strength for the chosen grade, using the same figures as the material
    ''' combo. An unmatched grade leaves the box unchanged, and the column estimate is rerun either
    ''' way.
    ''' </summary>
    Private Sub cob_cap_do_ben_bt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cob_cap_do_ben_bt.SelectedIndexChanged


        If cob_cap_do_ben_bt.Text = "B15" Then
            txt_Nen_BT.Text = "8.5"
        ElseIf cob_cap_do_ben_bt.Text = "B20" Then
            txt_Nen_BT.Text = "11.5"
        ElseIf cob_cap_do_ben_bt.Text = "B22.5" Then
            txt_Nen_BT.Text = 13
        ElseIf cob_cap_do_ben_bt.Text = "B25" Then
            txt_Nen_BT.Text = "14.5"
        ElseIf cob_cap_do_ben_bt.Text = "B30" Then
            txt_Nen_BT.Text = 17
        ElseIf cob_cap_do_ben_bt.Text = "B35" Then
            txt_Nen_BT.Text = "19.5"
        ElseIf cob_cap_do_ben_bt.Text = "B40" Then
            txt_Nen_BT.Text = 22
        ElseIf cob_cap_do_ben_bt.Text = "B45" Then
            txt_Nen_BT.Text = 25
        ElseIf cob_cap_do_ben_bt.Text = "B50" Then
            txt_Nen_BT.Text = "27.5"
        End If
        chon_tiet_dien_cot()
    End Sub

    ''' <summary>
    ''' The split runs in two steps, and the second step divides by the height just written and
    ''' rounded, not by the exact quotient. Writing each box also fires its TextChanged handler,
    ''' which recomputes the other side.
    ''' </summary>
    Private Sub btn_Chon_TD_Cot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Chon_TD_Cot.Click
        txt_H_cot.Text = Math.Round(Val(txt_Dien_tich_cot.Text) / Val(txt_B_cot.Text), 0)
        txt_B_cot.Text = Math.Round(Val(txt_Dien_tich_cot.Text) / Val(txt_H_cot.Text), 0)
    End Sub

    Private Sub txt_tai_trongTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_tai_trongTB.TextChanged
        chon_tiet_dien_cot()
    End Sub

    Private Sub txt_An_toan_BT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_An_toan_BT.TextChanged
        chon_tiet_dien_cot()
    End Sub

    Private Sub txt_Dien_Chiu_Tai_Cot_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Dien_Chiu_Tai_Cot.TextChanged
        chon_tiet_dien_cot()
    End Sub

    ''' <summary>
    ''' Recomputes the whole column chain from the four inputs: total load, then required area, then
    ''' the two sides. Any input edit or grade change therefore refreshes every derived box.
    ''' </summary>
    Sub chon_tiet_dien_cot()
        Dim Rb As Decimal = Val(txt_Nen_BT.Text)
        Dim K_an_toan As Decimal = Val(txt_An_toan_BT.Text)
        Dim tt As Decimal = Val(txt_tai_trongTB.Text)
        Dim dien_chiu_tai As Decimal = Val(txt_Dien_Chiu_Tai_Cot.Text)
        ' Example: load 10, tributary area 20 and factor 1.2 give 240.
        txt_Tong_tai_trong.Text = Math.Round(tt * dien_chiu_tai * K_an_toan, 0)
        ' The area is taken from the rounded total read back from its box. It divides by Rb×1000
        ' and multiplies by 100×100; with 240 and Rb 14.5 that is 240/14500×10000 = 165.5, shown
        ' as 166.
        txt_Dien_tich_cot.Text = Math.Round(Val(txt_Tong_tai_trong.Text) / (Rb * 1000) * 100 * 100, 0)
        ' Example with area 166 and width 20: H = 8.3, so 8. Writing H fires its handler, which
        ' sets B = 166/8 = 20.75, so 21. That fires the B handler, which gives H = 166/21 = 7.9,
        ' so 8 again; the text is unchanged, so no further event fires. The next line then writes
        ' 21 again, leaving H 8 and B 21.
        txt_H_cot.Text = Math.Round(Val(txt_Dien_tich_cot.Text) / Val(txt_B_cot.Text), 0)
        txt_B_cot.Text = Math.Round(Val(txt_Dien_tich_cot.Text) / Val(txt_H_cot.Text), 0)
    End Sub

    ''' <summary>
    ''' Each side handler writes the other side. TextChanged fires only when the text actually
    ''' changes, so the chain stops once a rounded value repeats.
    ''' </summary>
    Private Sub txt_B_cot_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_B_cot.TextChanged
        txt_H_cot.Text = Math.Round(Val(txt_Dien_tich_cot.Text) / Val(txt_B_cot.Text), 0)
    End Sub

    Private Sub txt_H_cot_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_H_cot.TextChanged
        txt_B_cot.Text = Math.Round(Val(txt_Dien_tich_cot.Text) / Val(txt_H_cot.Text), 0)
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if disposing the designer
        ' components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
