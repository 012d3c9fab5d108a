' Hosts a form and several drawing commands for detailing reinforcing bars in the active AutoCAD
' drawing. The form collects a bar shape type (1 to 6), its segment lengths, a mark number, a
' count, a diameter and a text height. Drawing a bar hides the form, asks for an insertion point,
' and passes these values with that point to Add_Line_With_XData_Detail and a label routine. The
' statistics commands read seven XData applications back from selected lines and group identical
' bars into the shared list Thong_Ke_List_dt, counted by Thong_Ke_Num_dt. They then draw one table
' row per group below a picked point. Form geometry is restored on load and saved on close under
' the key "DETAIL".
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.ComponentModel

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports System.Xml.Serialization
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports ExcelDataReader
Imports System.Runtime.InteropServices
Imports System.Windows.Threading
Imports System.Timers
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Net.Mail
Imports System.Net.NetworkInformation
Imports System.Management
''' <summary>
''' The form class also carries the command methods, so each command reads the text boxes and check
''' boxes of the instance it runs on.
''' </summary>
Public Class main_detail

    ''' <summary>
    ''' Size of the hovered picture box, saved on MouseEnter and put back on MouseLeave. One field
    ''' serves all four pictures because the pointer can only be over one of them at a time, and
    ''' each enter is followed by its leave.
    ''' </summary>
    Private initialSize As Size

    ''' <summary>
    ''' Entry command. It builds a fresh form on every call and shows it as a modal dialog, so the
    ''' command returns only after the form closes.
    ''' </summary>
    <CommandMethod("DTT_VALLAVAN")>
    Public Sub Lay_Chieu_Dai_PL()
        Dim MainForm = New main_detail
        ShowModalDialog(MainForm)
    End Sub

    ''' <summary>
    ''' Every shape check box change reruns An_Hien so the labels and inputs match the newly
    ''' selected type.
    ''' </summary>
    Private Sub Thep_loai1_CheckedChanged(sender As Object, e As EventArgs) Handles Thep_loai1.CheckedChanged
        An_Hien()
    End Sub
    Private Sub Thep_loai2_CheckedChanged(sender As Object, e As EventArgs) Handles Thep_loai2.CheckedChanged
        An_Hien()
    End Sub

    Private Sub Thep_loai3_CheckedChanged(sender As Object, e As EventArgs) Handles Thep_loai3.CheckedChanged
        An_Hien()
    End Sub

    Private Sub Thep_loai5_CheckedChanged(sender As Object, e As EventArgs) Handles Thep_loai5.CheckedChanged
        An_Hien()
    End Sub
    Private Sub Thep_loai4_CheckedChanged(sender As Object, e As EventArgs) Handles Thep_loai4.CheckedChanged
        An_Hien()
    End Sub
    Private Sub Thep_loai6_CheckedChanged(sender As Object, e As EventArgs) Handles Thep_loai6.CheckedChanged
        An_Hien()
    End Sub

    ''' <summary>
    ''' Brings back the position and size that main_detail_FormClosing saved under "DETAIL".
    ''' </summary>
    Private Sub main_detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)

    End Sub
    ''' <summary>
    ''' Reconfigures the inputs for the chosen shape, testing types in the order 4, 5, 6, 2, 3 and
    ''' falling back to type 1 when none is checked. Every branch writes 0 into all three inputs, so
    ''' switching type discards any typed lengths. Type 4 shows L1 and hook M, type 5 shows L1, L2
    ''' and M, type 6 shows diameter D and M, type 2 shows L1 and L2, type 3 shows L1 to L3, and
    ''' type 1 shows L1 alone. Only type 1 shows the Chieu_dai button, which measures picked curves
    ''' into txtL1.
    ''' </summary>
    Sub An_Hien()
        If Thep_loai4.Checked = True Then
            lbl_L1.Visible = True
            lbl_L1.Text = "- Chiều dài đoạn L1:"
            txtL1.Visible = True
            txtL1.Text = 0
            lbl_L2.Visible = True
            lbl_L2.Text = "- Chiều dài móc M:"
            txtL2.Visible = True
            txtL2.Text = 0
            lbl_L3.Visible = False
            txtL3.Visible = False
            txtL3.Text = 0
            Chieu_dai.Visible = False
        ElseIf Thep_loai5.Checked = True Then
            lbl_L1.Visible = True
            lbl_L1.Text = "- Chiều dài đoạn L1:"
            txtL1.Visible = True
            txtL1.Text = 0
            lbl_L2.Visible = True
            lbl_L2.Text = "- Chiều dài đoạn L2:"
            txtL2.Visible = True
            txtL2.Text = 0
            lbl_L3.Visible = True
            lbl_L3.Text = "- Chiều dài móc M:"
            txtL3.Visible = True
            txtL3.Text = 0
            Chieu_dai.Visible = False
        ElseIf Thep_loai6.Checked = True Then
            lbl_L1.Visible = True
            lbl_L1.Text = "- Đường kính D:"
            txtL1.Visible = True
            txtL1.Text = 0
            lbl_L2.Visible = True
            lbl_L2.Text = "- Chiều dài móc M:"
            txtL2.Visible = True
            txtL2.Text = 0
            lbl_L3.Visible = False
            txtL3.Visible = False
            txtL3.Text = 0
            Chieu_dai.Visible = False
        ElseIf Thep_loai2.Checked = True Then
            lbl_L1.Visible = True
            lbl_L1.Text = "- Chiều dài đoạn L1:"
            txtL1.Visible = True
            txtL1.Text = 0
            lbl_L2.Visible = True
            lbl_L2.Text = "- Chiều dài đoạn L2:"
            txtL2.Visible = True
            txtL2.Text = 0
            lbl_L3.Visible = False
            txtL3.Visible = False
            txtL3.Text = 0
            Chieu_dai.Visible = False
        ElseIf Thep_loai3.Checked = True Then
            lbl_L1.Visible = True
            lbl_L1.Text = "- Chiều dài đoạn L1:"
            txtL1.Visible = True
            txtL1.Text = 0
            lbl_L2.Visible = True
            lbl_L2.Text = "- Chiều dài đoạn L2:"
            txtL2.Visible = True
            txtL2.Text = 0
            lbl_L3.Visible = True
            lbl_L3.Text = "- Chiều dài đoạn L3:"
            txtL3.Visible = True
            txtL3.Text = 0
            Chieu_dai.Visible = False
        Else
            lbl_L1.Visible = True
            lbl_L1.Text = "- Chiều dài đoạn L1:"
            txtL1.Visible = True
            txtL1.Text = 0
            lbl_L2.Visible = False
            txtL2.Visible = False
            txtL2.Text = 0
            lbl_L3.Visible = False
            txtL3.Visible = False
            txtL3.Text = 0
            Chieu_dai.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Only txtL1 is tested for emptiness. The other inputs go through implicit Decimal conversion
    ''' further down, so empty or non-numeric text there raises a conversion error.
    ''' </summary>
    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        If txtL1.Text = "" Then
            MsgBox("Bạn chưa nhập chiều dài thanh thép", 64, "Thông báo!")
        Else
            ' The setup call comes before picking, and the form is hidden so the user can click in
            ' the drawing.
            Khoi_Tao_sxcad()
            Me.Hide()
            Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt mặt bằng, mặt cắt thang bộ..."})
            ' When the pick sets SYS_GET_OUT2, the form reappears and nothing is drawn.
            If SYS_GET_OUT2 Then
                Me.Show()
                Exit Sub
            End If
            Dim L1 As Decimal
            Dim L2 As Decimal
            Dim L3 As Decimal
            Dim SLT As Decimal
            Dim DKT As Decimal
            Dim Totail As Decimal
            Dim Loai_thep As Integer
            ' Computes the total developed length for each type, using the same test order as
            ' An_Hien. Type 4 with L1=1000 and M=100 gives 1000+2*100=1200. Type 5 with 300, 500
            ' and 100 gives 2*900=1800. Type 6 with D=200 and M=100 gives π*200+200≈828.3. The
            ' statistics commands rebuild the same totals from the stored values.
            If Thep_loai4.Checked = True Then
                L1 = txtL1.Text
                L2 = txtL2.Text
                L3 = 0
                Totail = L1 + (2 * L2)
                Loai_thep = 4
            ElseIf Thep_loai5.Checked = True Then
                L1 = txtL1.Text
                L2 = txtL2.Text
                L3 = txtL3.Text
                Totail = 2 * (L1 + L2 + L3)
                Loai_thep = 5
            ElseIf Thep_loai6.Checked = True Then
                L1 = txtL1.Text
                L2 = txtL2.Text
                L3 = 0
                Totail = (Math.PI * L1) + 2 * L2
                Loai_thep = 6
            ElseIf Thep_loai2.Checked = True Then
                L1 = txtL1.Text
                L2 = txtL2.Text
                L3 = 0
                Totail = L1 + L2
                Loai_thep = 2
            ElseIf Thep_loai3.Checked = True Then
                L1 = txtL1.Text
                L2 = txtL2.Text
                L3 = txtL3.Text
                Totail = L1 + L2 + L3
                Loai_thep = 3
            Else
                L1 = txtL1.Text
                L2 = 0
                L3 = 0
                Totail = L1
                Loai_thep = 1
            End If
            ' SLT comes from so_hieu_thep and DKT from slthep. The same two values go to both the
            ' line call and the label call.
            SLT = so_hieu_thep.Text
            DKT = slthep.Text
            Dim Dkinh_thep As Decimal = dkthep.Text
            ' Only the raw segment values and the type code are passed, not Totail, so a later
            ' table recomputes the length from the type.
            Add_Line_With_XData_Detail(0, 0, 0, 200, L1, L2, L3, SLT, DKT, Dkinh_thep, Loai_thep, pt.X, pt.Y)
            Dim Noi_Dung_Detaill As String
            ' %%c is AutoCAD's text code for the diameter symbol. With SLT=3, DKT=5, diameter 12
            ' and total 1200 this builds "(3) 5%%c12 L=1200". The variant without the mark prefix,
            ' "5%%c12 L=1200", is what reaches KHT_tren_phai_detail, with SLT passed separately.
            Noi_Dung_Detaill = "(" & SLT & ") " & DKT & "%%c" & Dkinh_thep & " L=" & Math.Round(Totail, 0)
            Dim Noi_Dung_Detaill_TL As String
            Noi_Dung_Detaill_TL = DKT & "%%c" & Dkinh_thep & " L=" & Math.Round(Totail, 0)
            ' The text height from TextBox1 is passed both as a Decimal and through CInt, and the
            ' picked point's coordinates are also rounded to integers by CInt.
            Dim Cao_do_chu As Decimal = TextBox1.Text
            KHT_tren_phai_detail(0, 0, 0, LA_DIM, CInt(Cao_do_chu), Noi_Dung_Detaill_TL, SLT, Cao_do_chu, 0.7, LA_TEXT, CInt(pt.X), CInt(pt.Y))
        End If

        ' Reached after the empty-length message or after a finished draw, but not after an
        ' aborted pick, which exits earlier.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
    End Sub

    ''' <summary>
    ''' If Kiem_Tra_Ban_Quyen99 returns False, only the Active_main dialog is shown. Otherwise the
    ''' form is hidden, the statistics command runs, and the form is closed rather than shown again.
    ''' </summary>
    Private Sub Thong_Ke_Click(sender As Object, e As EventArgs) Handles Thong_Ke.Click

        Dim active = New Active_main
        If active.Kiem_Tra_Ban_Quyen99() = False Then
            ShowModalDialog(active)
        Else
            Me.Hide()
            Call THONGKE_DETAIL_THEP()
            Me.Close()
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Tang_So()
    End Sub
    ''' <summary>
    ''' Increments the mark number. The text passes through CSng and is then stored in an Integer,
    ''' where VB rounds halves to even: "7" becomes 8, and "2.5" becomes 2 and then 3. Empty or
    ''' non-numeric text raises a conversion error.
    ''' </summary>
    Sub Tang_So()
        Dim Hieu_So As Integer
        Hieu_So = CSng(so_hieu_thep.Text)
        Hieu_So = Hieu_So + 1
        so_hieu_thep.Text = Hieu_So
    End Sub

    ''' <summary>
    ''' Fills txtL1 with the summed length of curves the user picks in the drawing, with the form
    ''' hidden during selection.
    ''' </summary>
    Private Sub Chieu_dai_Click(sender As Object, e As EventArgs) Handles Chieu_dai.Click
        Me.Hide()
        Dim Totail As Decimal
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' The filter accepts arcs, circles, ellipses, lines, lightweight polylines and splines. It
        ' also accepts old-style POLYLINE entities whose group 70 flags have none of bits 16, 32
        ' or 64 (16+32+64=112), which leaves out the mesh and polyface variants those bits mark.
        Dim filter = New SelectionFilter(New TypedValue() {
                                                               New TypedValue(-4, "<OR"),
                                                               New TypedValue(0, "ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,SPLINE"),
                                                               New TypedValue(-4, "<AND"),
                                                               New TypedValue(0, "POLYLINE"),
                                                               New TypedValue(-4, "<NOT"),
                                                               New TypedValue(-4, "&"),
                                                               New TypedValue(70, 112),
                                                               New TypedValue(-4, "NOT>"),
                                                               New TypedValue(-4, "AND>"),
                                                               New TypedValue(-4, "OR>")
                                                           })
        Dim result As PromptSelectionResult = ed.GetSelection(filter)
        ' A cancelled or failed selection reshows the form and leaves txtL1 unchanged.
        If result.Status <> PromptStatus.OK Then Me.Show() : Exit Sub
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim curves As IEnumerable(Of Curve) = result.Value.Cast(Of SelectedObject).[Select](Function(so) DirectCast(tr.GetObject(so.ObjectId, OpenMode.ForRead), Curve))
            ' Each curve's length is its distance at the end parameter. Lengths are grouped by
            ' .NET type name and summed per type. For example, lines of 1000 and 2000 plus an arc
            ' of 471.2 give Line=3000 and Arc=471.2, for a total of 3471.2.
            Dim curveLengths As Dictionary(Of String, Double) = curves.ToLookup(Function(curve) curve.GetType().[Name], Function(curve) curve.GetDistanceAtParameter(curve.EndParam)).ToDictionary(Function(group) group.Key, Function(group) group.Sum())

            Totail = curveLengths.Values.Sum
            tr.Commit()
        End Using
        ' Takes the absolute value, then rounds to a whole number: 3471.2 becomes 3471. Decimal
        ' Math.Round sends a .5 to the even neighbour.
        txtL1.Text = Math.Round(Math.Abs(Totail))
        Me.Show()
    End Sub
    '==== Tạo thép theo chiều dài ======================================
    <CommandMethod("DATA_DETAIL")>
    Public Sub DATA_DETAIL()
        ' Command variant that knows only types 1 to 3 and treats anything else as type 1. It
        ' labels with plain text through AddTextSXC, writing "d" before the diameter and the
        ' unrounded sum L1+L2+L3. With mark 3, DKT 5, diameter 12 and lengths 1000 and 500, the
        ' label is "(3) 5d12 L=1500".
        Dim Loai_thep As Integer
        If Thep_loai2.Checked = True Then
            Loai_thep = 2
        ElseIf Thep_loai3.Checked = True Then
            Loai_thep = 3
        Else
            Loai_thep = 1
        End If
        Dim L1 As Decimal
        Dim L2 As Decimal
        Dim L3 As Decimal
        ' The setup call must come before the point pick, because the pick writes the shared point
        ' pt that the drawing calls below use.
        Khoi_Tao_sxcad()
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt thông tin thép"})
        If Thep_loai2.Checked = True Then
            L1 = txtL1.Text
            L2 = txtL2.Text
            L3 = 0
        ElseIf Thep_loai3.Checked = True Then
            L1 = txtL1.Text
            L2 = txtL2.Text
            L3 = txtL3.Text
        Else
            L1 = txtL1.Text
            L2 = 0
            L3 = 0
        End If
        Dim SLT As Decimal = so_hieu_thep.Text
        Dim DKT As Decimal = slthep.Text
        Dim Dkinh_thep As Decimal = dkthep.Text
        Add_Line_With_XData_Detail(0, 0, 0, 200, L1, L2, L3, SLT, DKT, Dkinh_thep, Loai_thep, pt.X, pt.Y)
        Dim Chieu_dai = L1 + L2 + L3
        Dim Noi_Dung_Detaill As String
        Noi_Dung_Detaill = "(" & SLT & ") " & DKT & "d" & Dkinh_thep & " L=" & Chieu_dai
        Dim Cao_do_chu As Decimal = TextBox1.Text
        AddTextSXC(0, 0, Noi_Dung_Detaill, Cao_do_chu, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
    End Sub
    '===== Thống kê thép ==============================================================
    <CommandMethod("THONGKE_DETAIL_THEP")>
    Public Sub THONGKE_DETAIL_THEP()
        ' Builds the bar table from selected lines. With On Error Resume Next, any failing
        ' statement is skipped and execution goes on, including XData conversions and drawing
        ' calls, so a bad entity yields zeros or a partial row instead of stopping the command.
        On Error Resume Next
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' The selection has no filter, and non-line entities are ignored further down.
        Dim selected As PromptSelectionResult = ed.GetSelection()
        ' Only a cancelled selection returns here. An empty set returns at the Count test.
        If selected.Status = PromptStatus.OK Then

        ElseIf selected.Status = PromptStatus.Cancel Then
            Exit Sub
        End If
        Dim selset = selected.Value
        If selset.Count = 0 Then
            Exit Sub
        End If
        ' Resetting the shared count starts a new table on each run. Groups are written from index
        ' 1 upward, overwriting earlier contents.
        Thong_Ke_Num_dt = 0
        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction()

            For Each sObjectId As SelectedObject In selset
                Dim tPk As Entity = trans.GetObject(sObjectId.ObjectId, OpenMode.ForRead)
                Dim TEN_DOI_TUONG As String = tPk.GetType().Name
                ' Only entities whose runtime type name is exactly "Line" are counted.
                If TEN_DOI_TUONG = "Line" Then
                    Dim SelectP = DirectCast(tPk, Line)
                    Dim Pstart = SelectP.StartPoint
                    Dim Pend = SelectP.EndPoint
                    Dim Chieu_dai As Decimal = 0
                    Dim L1 As Decimal = 0
                    Dim L2 As Decimal = 0
                    Dim L3 As Decimal = 0
                    Dim SL_Thep As Decimal = 0
                    Dim DK_Thep As Decimal = 0
                    Dim Loai_Thep As Decimal = 0
                    Dim dbObjAcc As DBObject = trans.GetObject(SelectP.ObjectId, 0)

                    ' Each of the seven XData applications is scanned for group 1070, a 16-bit
                    ' integer. The last such item wins, and a missing application leaves the value
                    ' at 0, so stored values come back as whole numbers.
                    Dim XDataTyped As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp1)
                    If XDataTyped IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped
                            If tv.TypeCode = 1070 Then
                                Chieu_dai = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped1 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp2)
                    If XDataTyped1 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped1
                            If tv.TypeCode = 1070 Then
                                L1 = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped2 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp3)
                    If XDataTyped2 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped2
                            If tv.TypeCode = 1070 Then
                                L2 = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped3 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp4)
                    If XDataTyped3 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped3
                            If tv.TypeCode = 1070 Then
                                L3 = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped4 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp5)
                    If XDataTyped4 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped4
                            If tv.TypeCode = 1070 Then
                                SL_Thep = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped5 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp6)
                    If XDataTyped5 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped5
                            If tv.TypeCode = 1070 Then
                                DK_Thep = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped6 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp7)
                    If XDataTyped6 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped6
                            If tv.TypeCode = 1070 Then
                                Loai_Thep = tv.Value
                            End If
                        Next
                    End If

                    ' Linear search for a group whose seven stored fields all equal this line's
                    ' values. A match bumps SoLuong_DT; otherwise a new group is appended at the
                    ' next index. Three lines with identical XData therefore make one group with
                    ' SoLuong_DT=3.
                    Dim NewCombo As Boolean = 0
                    For i = 0 To Thong_Ke_Num_dt
                        If Chieu_dai = Thong_Ke_List_dt(i).Dai_Thep1 And L1 = Thong_Ke_List_dt(i).Dai_Thep2 And L2 = Thong_Ke_List_dt(i).Dai_Thep3 And L3 = Thong_Ke_List_dt(i).SH_Thep And SL_Thep = Thong_Ke_List_dt(i).SL_Thep And DK_Thep = Thong_Ke_List_dt(i).DK_Thep And Loai_Thep = Thong_Ke_List_dt(i).Loai_Thep Then
                            Thong_Ke_List_dt(i).SoLuong_DT += 1
                            NewCombo = True
                            Exit For
                        End If
                    Next
                    If NewCombo = False Then
                        Thong_Ke_Num_dt += 1
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Dai_Thep1 = Chieu_dai
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Dai_Thep2 = L1
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Dai_Thep3 = L2
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).SH_Thep = L3
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).SL_Thep = SL_Thep
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).DK_Thep = DK_Thep
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Loai_Thep = Loai_Thep
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).SoLuong_DT = 1
                    End If
                End If
            Next
        End Using
        ' The table point is picked after the transaction closes. A set SYS_GET_OUT2 stops before
        ' anything is drawn.
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn điểm đặt"})
        If SYS_GET_OUT2 Then Exit Sub
        If Thong_Ke_Num_dt > 0 Then
            ' Groups occupy indices 1 to Thong_Ke_Num_dt, giving one row per group.
            For i = 1 To Thong_Ke_Num_dt
                Dim UserThep() As Decimal = New Decimal() {Thong_Ke_List_dt(i).Dai_Thep1, Thong_Ke_List_dt(i).Dai_Thep2, Thong_Ke_List_dt(i).Dai_Thep3, Thong_Ke_List_dt(i).SH_Thep, Thong_Ke_List_dt(i).SL_Thep, Thong_Ke_List_dt(i).DK_Thep, Thong_Ke_List_dt(i).Loai_Thep, Thong_Ke_List_dt(i).SoLuong_DT}
                Dim Thep_dai_1 As Decimal = UserThep(0)
                Dim Thep_dai_2 As Decimal = UserThep(1)
                Dim Thep_dai_3 As Decimal = UserThep(2)
                Dim SH_thep As Decimal = UserThep(3)
                Dim SL_Thep As Decimal = UserThep(4)
                Dim DK_thep As Decimal = UserThep(5)
                Dim Loai_thep As Decimal = UserThep(6)
                Dim So_Luong_DT As Decimal = UserThep(7)
                On Error Resume Next
                Dim pt_1_x As Decimal = pt.X
                ' Row i has its base at pt.Y - i*90, so rows are 90 high and stack downward. With
                ' pt.Y=0 and three groups, the bases are -90, -180 and -270.
                Dim pt_1_y As Decimal = pt.Y - CInt(i * 90)
                Dim pt_TT_X As Decimal = pt.X
                Dim pt_TT_Y As Decimal = pt.Y - 90
                ' The header block goes in once, with the first row, at offset (-150, 440) from
                ' (pt.X, pt.Y-90).
                If i = 1 Then Insert_Block1(-150, 440, "TIEUDE.BTKD", pt_TT_X, pt_TT_Y)
                ' Every row draws vertical separators at x offsets -150, 0, 100, 705, 830, 1050,
                ' 1175, 1300, 1520 and 1740, each spanning the row's 90 height. Horizontal
                ' segments at the row base cover only 0–100 and 705–1740.
                Addline1(-150, 90, -150, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(0, 90, 0, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(100, 90, 100, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(705, 90, 705, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(830, 90, 830, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1050, 90, 1050, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1175, 90, 1175, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1300, 90, 1300, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1520, 90, 1520, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1740, 90, 1740, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(0, 0, 100, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(705, 0, 1740, 0, LA_BT, pt_1_x, pt_1_y)
                ' The full-width closing line sits at pt.Y-90-(N-1)*90 = pt.Y-N*90, the base of
                ' the last row. It lands in the same place on every iteration; for N=3 and pt.Y=0
                ' that is -270.
                Addline1(-150, 0, 1740, 0, LA_BT, pt_1_x, pt_TT_Y - (Thong_Ke_Num_dt - 1) * 90)

                ' In each branch, Ktron = total length × SL × HS, and ThepF is Ktron times this
                ' factor times the squared diameter value, rounded to two decimals.
                Dim Dia_thep As Decimal = 0.00000616537558266997D
                ' Dispatches on the stored type code, with totals matching btnVe_Click. The
                ' diameter comes from DK_thep, the mark argument from SH_thep and the count from
                ' SL_Thep, and HS is the number of identical lines. A type 4 group with 1000 and
                ' 100 gives L_Tong=1200; with SL=5 and HS=2, Ktron=12000.
                If Loai_thep = 1 Then
                    Dim L1 As Decimal = Thep_dai_1
                    Dim D As Decimal = DK_thep
                    Dim L_Tong As Decimal = L1
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * D ^ 2, 2)
                    Add_TK_Type1_Ex_MD(pt_1_x, pt_1_y, TTT_thep, L_Tong, D, SL, HS)
                ElseIf Loai_thep = 2 Then
                    Dim L1 As Decimal = Thep_dai_2
                    Dim L2 As Decimal = DK_thep
                    Dim L_Tong As Decimal = Thep_dai_1 + Thep_dai_2
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * L2 ^ 2, 2)
                    Add_TK_Type5_Ex_MD(pt_1_x, pt_1_y, TTT_thep, Thep_dai_1, Thep_dai_2, L2, SL, HS)
                ElseIf Loai_thep = 3 Then
                    Dim L1 As Decimal = Thep_dai_2
                    Dim L2 As Decimal = DK_thep
                    Dim L_Tong As Decimal = Thep_dai_1 + Thep_dai_2 + Thep_dai_3
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * L2 ^ 2, 2)
                    Add_TK_Type8_Ex_MD(pt_1_x, pt_1_y, TTT_thep, Thep_dai_1, Thep_dai_2, Thep_dai_3, L2, SL, HS)
                ElseIf Loai_thep = 4 Then
                    Dim L1 As Decimal = Thep_dai_1
                    Dim L2 As Decimal = DK_thep
                    Dim L_Tong As Decimal = Thep_dai_1 + 2 * Thep_dai_2
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * L2 ^ 2, 2)
                    Add_TK_Type3_Ex_MB(pt_1_x, pt_1_y, TTT_thep, Thep_dai_1, Thep_dai_2, L2, SL, HS)
                ElseIf Loai_thep = 5 Then
                    Dim L1 As Decimal = Thep_dai_1
                    Dim L2 As Decimal = Thep_dai_2
                    Dim L3 As Decimal = Thep_dai_3
                    Dim L4 As Decimal = DK_thep
                    Dim L_Tong As Decimal = 2 * (Thep_dai_1 + Thep_dai_2 + Thep_dai_3)
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * L4 ^ 2, 2)
                    Add_TK_Type13_Ex_MD(pt_1_x, pt_1_y, TTT_thep, L1, L2, L3, L4, SL, HS)
                ElseIf Loai_thep = 6 Then
                    Dim L1 As Decimal = Thep_dai_1
                    Dim L2 As Decimal = Thep_dai_2
                    Dim L3 As Decimal = DK_thep
                    ' Math.PI is a Double and is converted to Decimal when assigned. With D=200
                    ' and M=100, the total is about 828.3.
                    Dim L_Tong As Decimal = (Math.PI * Thep_dai_1 + 2 * Thep_dai_2)
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * L3 ^ 2, 2)
                    Add_TK_Type15_Ex_Thep_dai_tron(pt_1_x, pt_1_y, TTT_thep, L1, L2, DK_thep, SL_Thep, HS)
                Else

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Same selection, grouping and grid drawing as THONGKE_DETAIL_THEP, but row contents are drawn
    ''' only for types 1 to 3. Groups of types 4 to 6 get empty grid rows.
    ''' </summary>
    <CommandMethod("THONGKE_DETAIL_THEP1")>
    Public Sub THONGKE_DETAIL_THEP1()
        On Error Resume Next
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim selected As PromptSelectionResult = ed.GetSelection()
        If selected.Status = PromptStatus.OK Then

        ElseIf selected.Status = PromptStatus.Cancel Then
            Exit Sub
        End If
        Dim selset = selected.Value
        If selset.Count = 0 Then
            Exit Sub
        End If
        ' Resets the shared group count, so this command and THONGKE_DETAIL_THEP overwrite the
        ' same list.
        Thong_Ke_Num_dt = 0
        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction()

            For Each sObjectId As SelectedObject In selset
                Dim tPk As Entity = trans.GetObject(sObjectId.ObjectId, OpenMode.ForRead)
                Dim TEN_DOI_TUONG As String = tPk.GetType().Name
                If TEN_DOI_TUONG = "Line" Then
                    Dim SelectP = DirectCast(tPk, Line)
                    Dim Pstart = SelectP.StartPoint
                    Dim Pend = SelectP.EndPoint
                    Dim Chieu_dai As Decimal = 0
                    Dim L1 As Decimal = 0
                    Dim L2 As Decimal = 0
                    Dim L3 As Decimal = 0
                    Dim SL_Thep As Decimal = 0
                    Dim DK_Thep As Decimal = 0
                    Dim Loai_Thep As Decimal = 0
                    Dim dbObjAcc As DBObject = trans.GetObject(SelectP.ObjectId, 0)

                    Dim XDataTyped As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp1)
                    If XDataTyped IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped
                            If tv.TypeCode = 1070 Then
                                Chieu_dai = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped1 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp2)
                    If XDataTyped1 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped1
                            If tv.TypeCode = 1070 Then
                                L1 = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped2 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp3)
                    If XDataTyped2 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped2
                            If tv.TypeCode = 1070 Then
                                L2 = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped3 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp4)
                    If XDataTyped3 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped3
                            If tv.TypeCode = 1070 Then
                                L3 = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped4 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp5)
                    If XDataTyped4 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped4
                            If tv.TypeCode = 1070 Then
                                SL_Thep = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped5 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp6)
                    If XDataTyped5 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped5
                            If tv.TypeCode = 1070 Then
                                DK_Thep = tv.Value
                            End If
                        Next
                    End If
                    Dim XDataTyped6 As ResultBuffer = dbObjAcc.GetXDataForApplication(XData_dtApp7)
                    If XDataTyped6 IsNot Nothing Then
                        For Each tv As TypedValue In XDataTyped6
                            If tv.TypeCode = 1070 Then
                                Loai_Thep = tv.Value
                            End If
                        Next
                    End If

                    ' Groups only when all seven XData values match, exactly as in
                    ' THONGKE_DETAIL_THEP.
                    Dim NewCombo As Boolean = 0
                    For i = 0 To Thong_Ke_Num_dt
                        If Chieu_dai = Thong_Ke_List_dt(i).Dai_Thep1 And L1 = Thong_Ke_List_dt(i).Dai_Thep2 And L2 = Thong_Ke_List_dt(i).Dai_Thep3 And L3 = Thong_Ke_List_dt(i).SH_Thep And SL_Thep = Thong_Ke_List_dt(i).SL_Thep And DK_Thep = Thong_Ke_List_dt(i).DK_Thep And Loai_Thep = Thong_Ke_List_dt(i).Loai_Thep Then
                            Thong_Ke_List_dt(i).SoLuong_DT += 1
                            NewCombo = True
                            Exit For
                        End If
                    Next
                    If NewCombo = False Then
                        Thong_Ke_Num_dt += 1
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Dai_Thep1 = Chieu_dai
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Dai_Thep2 = L1
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Dai_Thep3 = L2
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).SH_Thep = L3
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).SL_Thep = SL_Thep
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).DK_Thep = DK_Thep
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).Loai_Thep = Loai_Thep
                        Thong_Ke_List_dt(Thong_Ke_Num_dt).SoLuong_DT = 1
                    End If
                End If
            Next
        End Using
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn điểm đặt"})
        If SYS_GET_OUT2 Then Exit Sub
        If Thong_Ke_Num_dt > 0 Then
            For i = 1 To Thong_Ke_Num_dt
                Dim UserThep() As Decimal = New Decimal() {Thong_Ke_List_dt(i).Dai_Thep1, Thong_Ke_List_dt(i).Dai_Thep2, Thong_Ke_List_dt(i).Dai_Thep3, Thong_Ke_List_dt(i).SH_Thep, Thong_Ke_List_dt(i).SL_Thep, Thong_Ke_List_dt(i).DK_Thep, Thong_Ke_List_dt(i).Loai_Thep, Thong_Ke_List_dt(i).SoLuong_DT}
                Dim Thep_dai_1 As Decimal = UserThep(0)
                Dim Thep_dai_2 As Decimal = UserThep(1)
                Dim Thep_dai_3 As Decimal = UserThep(2)
                Dim SH_thep As Decimal = UserThep(3)
                Dim SL_Thep As Decimal = UserThep(4)
                Dim DK_thep As Decimal = UserThep(5)
                Dim Loai_thep As Decimal = UserThep(6)
                Dim So_Luong_DT As Decimal = UserThep(7)
                On Error Resume Next
                Dim pt_1_x As Decimal = pt.X
                Dim pt_1_y As Decimal = pt.Y - CInt(i * 90)
                Dim pt_TT_X As Decimal = pt.X
                Dim pt_TT_Y As Decimal = pt.Y - 90
                If i = 1 Then Insert_Block1(-150, 440, "TIEUDE.BTKD", pt_TT_X, pt_TT_Y)
                Addline1(-150, 90, -150, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(0, 90, 0, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(100, 90, 100, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(705, 90, 705, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(830, 90, 830, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1050, 90, 1050, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1175, 90, 1175, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1300, 90, 1300, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1520, 90, 1520, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(1740, 90, 1740, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(0, 0, 100, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(705, 0, 1740, 0, LA_BT, pt_1_x, pt_1_y)
                Addline1(-150, 0, 1740, 0, LA_BT, pt_1_x, pt_TT_Y - (Thong_Ke_Num_dt - 1) * 90)

                Dim Dia_thep As Decimal = 0.00000616537558266997D
                If Loai_thep = 1 Then
                    Dim L1 As Decimal = Thep_dai_1
                    Dim D As Decimal = DK_thep
                    Dim L_Tong As Decimal = L1
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * D ^ 2, 2)
                    Add_TK_Type1_Ex_MD(pt_1_x, pt_1_y, TTT_thep, L_Tong, D, SL, HS)
                ElseIf Loai_thep = 2 Then
                    Dim L1 As Decimal = Thep_dai_2
                    Dim L2 As Decimal = DK_thep
                    Dim L_Tong As Decimal = Thep_dai_1 + Thep_dai_2
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * L2 ^ 2, 2)
                    Add_TK_Type5_Ex_MD(pt_1_x, pt_1_y, TTT_thep, Thep_dai_1, Thep_dai_2, L2, SL, HS)
                ElseIf Loai_thep = 3 Then
                    Dim L1 As Decimal = Thep_dai_2
                    Dim L2 As Decimal = DK_thep
                    Dim L_Tong As Decimal = Thep_dai_1 + Thep_dai_2 + Thep_dai_3
                    Dim SoLuong As Decimal = SL_Thep
                    Dim SL As Decimal = SoLuong
                    Dim TTT_thep As Decimal = SH_thep
                    Dim HS As Decimal = So_Luong_DT
                    Dim Ktron As Decimal = L_Tong * SL * HS
                    Dim ThepF As Decimal = Math.Round((Ktron * Dia_thep) * L2 ^ 2, 2)
                    Add_TK_Type8_Ex_MD(pt_1_x, pt_1_y, TTT_thep, Thep_dai_1, Thep_dai_2, Thep_dai_3, L2, SL, HS)
                Else

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets colour index 3 (green in the AutoCAD colour index) on every selected entity. The
    ''' transaction commits only when selection succeeds; otherwise disposing it without Commit
    ''' discards nothing but also changes nothing.
    ''' </summary>
    <CommandMethod("VD1")>
    Public Sub DocHelp123()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using xAct As Transaction = db.TransactionManager.StartTransaction()
            Dim selected As PromptSelectionResult = doc.Editor.GetSelection()
            If selected.Status = PromptStatus.OK Then
                Dim selset As SelectionSet = selected.Value
                For Each sObjId As SelectedObject In selset
                    If Not IsDBNull(sObjId) Then
                        Dim Entity As Entity = xAct.GetObject(sObjId.ObjectId, OpenMode.ForWrite)
                        If Not IsDBNull(Entity) Then Entity.ColorIndex = 3
                    End If
                Next
                xAct.Commit()
            End If

        End Using
    End Sub
    ''' <summary>
    ''' Dimensions selected lines. Lines of 11700 units or more are replaced by two overlapping
    ''' horizontal pieces; shorter ones keep their geometry and get one dimension.
    ''' </summary>
    <CommandMethod("CLL")>
    Public Sub ExtendLines1()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor

        Dim lineSS As SelectionSet = SelectLines(ed, vbLf & "Select lines to extend: ")
        If lineSS Is Nothing Then
            Return
        End If

        ' Get the Line object to modify
        Using atr As Transaction = db.TransactionManager.StartTransaction
            For Each soLine As SelectedObject In lineSS
                Dim line As Line = atr.GetObject(soLine.ObjectId, OpenMode.ForWrite)
                Dim Pstart = line.StartPoint
                Dim Pend = line.EndPoint
                ' The length uses only X and Y, so Z is ignored, and it is rounded to a whole
                ' number. From (0,0) to (3000,4000) the result is 5000.
                Dim lengthline = CDec(Math.Round(((((Pstart.X - Pend.X) ^ 2) + ((Pstart.Y - Pend.Y) ^ 2)) ^ 0.5), 0))
                Dim xdem = CDec(Pstart.X)
                Dim ydem = CDec(Pstart.Y)
                Dim xem = CDec(Pend.X)
                Dim yem = CDec(Pend.Y)
                ' At or above 11700 the original is erased. Both replacement pieces run along +X
                ' from the start point whatever the original direction was.
                If lengthline >= 11700 Then
                    line.Erase(True)
                    Call Addline0(xdem, ydem, xdem + 11700, ydem, LA_BT)
                    ' The second piece starts 600 before the first piece's end and sits 100
                    ' higher. For length 15000 from (0,0), the pieces are (0,0)–(11700,0) and
                    ' (11100,100)–(15000,100), and the dimension covers 0–11700 placed at y=-100.
                    Call Addline0(xdem + 11700 - 600, ydem + 100, xdem + lengthline, ydem + 100, LA_BT)
                    AddDimDetail_Fa(xdem, ydem, xdem + 11700, ydem, xdem, ydem - 100, 0)

                Else
                    ' The dimension spans the line's own endpoints, placed 100 below its start
                    ' point.
                    AddDimDetail_Fa(xdem, ydem, xem, yem, xdem, ydem - 100, 0)
                End If

            Next
            ' Commit is required for the erasures to persist; without it the transaction's changes
            ' are rolled back on dispose.
            atr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Prompts for a selection restricted to LINE entities, using msg as the prompt or a default
    ''' when msg is empty. Returns Nothing on cancel or when nothing is selected, so callers only
    ''' need a Nothing check.
    ''' </summary>
    Private Function SelectLines(ByVal ed As Editor,
                                 ByVal msg As String) As SelectionSet
        Dim pso As New PromptSelectionOptions
        pso.MessageForAdding = If(String.IsNullOrEmpty(msg),
                                                vbLf & "Select lines: ", msg)

        Dim sfType() As TypedValue = {New TypedValue(DxfCode.Start, "LINE")}
        Dim sf As New SelectionFilter(sfType)
        Dim psr As PromptSelectionResult = ed.GetSelection(pso, sf)

        If psr.Status <> PromptStatus.OK OrElse psr.Value.Count <= 0 Then
            Return Nothing
        End If
        Return psr.Value
    End Function

    ''' <summary>
    ''' Marks the link visited and opens the video page through the shell, using the default
    ''' browser.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        Process.Start(New ProcessStartInfo("https://www.youtube.com/watch?v=EXAMPLE0001") With {.UseShellExecute = True})
    End Sub

    ''' <summary>
    ''' Opens a link held in module-level fields through OpenShell. The other picture handlers do
    ''' the same with their own links.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        OpenShell(Module_vallavan.link_WB)
    End Sub
    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(Module_vallavan.link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(link_YTB)
    End Sub

    ''' <summary>
    ''' Saves the current size, then grows the picture by 10% per side: 40×40 becomes 44×44. The
    ''' Double products convert to Integer with round-half-to-even.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub


    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
    ''' <summary>
    ''' Saves form geometry under "DETAIL" on every close, including the close after the statistics
    ''' run, so the next load restores it.
    ''' </summary>
    Private Sub main_detail_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormSertting(Me, "DETAIL")
    End Sub
End Class
