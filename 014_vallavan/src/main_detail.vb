' Provides a steel-detail form and a set of AutoCAD commands for drawing rebar bars that carry
' data, and for tabulating those bars. The form collects a bar type from six radio buttons, up to
' three segment lengths, a mark, a count and a diameter. btnVe_Click computes the bar's total
' length, places a line and a label at a picked point, and saves the form's settings. The takeoff
' commands read the attached xdata back from selected lines and group identical bars in the shared
' array thong_ke_list_dt, counted by thong_ke_num_dt. They then draw one table row per group below
' a second picked point. Every drawing path needs pt to be filled by ChonDiemChen, and most check
' SYS_GET_OUT2 afterwards; further commands open a spreadsheet catalog, recolor a selection, split
' long lines and dimension them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD
Imports System.Reflection
Imports System.IO
Imports System.Web
Imports System.Object
Imports System.Drawing


''' <summary>
''' The form class. Its controls Thep_loai1 to Thep_loai6, txtL1 to txtL3, so_hieu_thep, slthep,
''' dkthep and TextBox1 are the inputs that every drawing method in this class reads.
''' </summary>
Public Class main_detail

    '++++++++++++ tạo mới 1 drawing vẽ Detail thép+++++++++++++++++++++++
    <CommandMethod("DTT_VALLAVAN")>
    Sub Lay_Chieu_Dai_PL()
        ' Opens a new instance of this form as an AutoCAD modal dialog, so all further work
        ' happens in that instance's event handlers until it closes.
        Dim main As New main_detail()
        Application.ShowModalDialog(main)
    End Sub

    '++++++++++++ Mở cataloge thép Cat_thep.xls++++++++++++++++++++++
    <CommandMethod("CTT_VALLAVAN")>
    Sub Mo_excel_1()
        ' Builds the catalog path from the folder that holds the running assembly, so the Data
        ' folder must sit beside the loaded DLL.
        Dim cur_assembly As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim rootfolder As String = System.IO.Path.GetDirectoryName(cur_assembly)
        ' GetDirectoryName returns no trailing separator except for a drive root, so one is added
        ' only when it is missing; for example "C:\Tools" becomes "C:\Tools\" and the file becomes
        ' "C:\Tools\Data\Cat_thep.xls".
        If Strings.Right(rootfolder, 1) <> "\" Then
            rootfolder += "\"
        End If
        Dim ttThep2 As String = rootfolder & "Data\Cat_thep.xls"
        Dim thongtin2 As String = ttThep2
        ' Process.Start with a document path opens the file in the program associated with its
        ' extension; it throws if the file or the association is missing, and p2 is not used
        ' afterwards.
        Dim p2 As Process = Process.Start(thongtin2)

    End Sub

    ''' <summary>
    ''' All six CheckedChanged handlers delegate to An_Hien. Switching radio buttons raises
    ''' CheckedChanged on both the old and the new button, so An_Hien runs twice per switch; both
    ''' runs see the same final Checked state and give the same layout.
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

    Private Sub main_detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Restores control values from the same key that btnVe_Click writes with SaveAllSettings,
        ' so a new dialog reopens with the last values that were drawn.
        RegistryHelper_lanhto.LoadAllSettings("vallaVan\Detail_Thep", Me)
    End Sub

    ''' <summary>
    ''' Reconfigures the three input rows for the checked bar type and resets every length box to 0,
    ''' so switching type discards any typed lengths. The branch order checks 4, 5, 6, 2 and 3, and
    ''' type 1 is the fallback when none of these is checked. The Chieu_dai measuring button is
    ''' shown only in that fallback, the only layout that uses L1 alone.
    ''' </summary>
    Sub An_Hien()
        If Thep_loai4.Checked Then
            lbl_L1.Visible = True
            lbl_L1.Text = "- Chiều dài đoạn L1:"
            txtL1.Visible = True
            ' Assigning the integer 0 to Text stores the string "0", which btnVe_Click later
            ' converts back to the Decimal 0.
            txtL1.Text = 0

            lbl_L2.Visible = True
            lbl_L2.Text = "- Chiều dài móc M:"
            txtL2.Visible = True
            txtL2.Text = 0

            ' Type 4 uses L1 plus a hook M; the third row is hidden and zeroed.
            lbl_L3.Visible = False
            txtL3.Visible = False
            txtL3.Text = 0

            Chieu_dai.Visible = False
        ElseIf Thep_loai5.Checked Then
            lbl_L1.Visible = True
            lbl_L1.Text = "- Chiều dài đoạn L1:"
            txtL1.Visible = True
            txtL1.Text = 0

            lbl_L2.Visible = True
            lbl_L2.Text = "- Chiều dài đoạn L2:"
            txtL2.Visible = True
            txtL2.Text = 0

            ' Type 5 shows all three rows, with the third one used for the hook M.
            lbl_L3.Visible = True
            lbl_L3.Text = "- Chiều dài móc M:"

            txtL3.Visible = True
            txtL3.Text = 0

            Chieu_dai.Visible = False

        ElseIf Thep_loai6.Checked Then
            lbl_L1.Visible = True
            ' Type 6 reuses the L1 row for the diameter D, which btnVe_Click multiplies by pi.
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
        ElseIf Thep_loai2.Checked Then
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
        ElseIf Thep_loai3.Checked Then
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

            ' Only the single-length layout offers picking curves in the drawing to fill txtL1.
            Chieu_dai.Visible = True
        End If
    End Sub

    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        ' L1 is the only input checked for emptiness. The other boxes are converted implicitly to
        ' Decimal, so non-numeric text in any box that is read raises a conversion error.
        If txtL1.Text = "" Then
            MsgBox("Bạn chưa nhập chiều dài thanh thép", vbInformation, "Thông báo!")
        Else
            ' The graphics environment and the dimension style are set up before any entity is
            ' placed.
            Khoi_Tao_Moi_Truong_Do_Hoa()
            Create_Dim_Style_Sub()

            ' The form is hidden so the user can pick in the drawing. On cancel it is shown again
            ' and the method returns before anything is drawn or saved.
            Hide()
            ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt mặt bằng, mặt cắt thang bộ...")
            If SYS_GET_OUT2 = True Then
                Show()
                Exit Sub
            End If

            Dim LTK1 As Decimal
            Dim LTK2 As Decimal
            Dim LTK3 As Decimal
            Dim LTK As Decimal
            Dim SH_thep As Decimal
            Dim DK_thep As Decimal
            Dim SL_thep As Decimal
            Dim Loai_Thep As Integer

            ' Total length LTK by type: 4 gives L1 + 2M (1000 and 100 give 1200); 5 gives
            ' 2(L1+L2+M) (300, 200 and 100 give 1200); 6 gives pi*D + 2M (200 and 75 give about
            ' 778.3); 2 gives L1+L2; 3 gives L1+L2+L3; otherwise L1 alone. THONGKE_DETAIL_THEP
            ' repeats these formulas.
            If Thep_loai4.Checked Then
                LTK1 = txtL1.Text
                LTK2 = txtL2.Text
                LTK3 = 0
                LTK = LTK1 + 2 * LTK2
                Loai_Thep = 4
            ElseIf Thep_loai5.Checked Then
                LTK1 = txtL1.Text
                LTK2 = txtL2.Text
                LTK3 = txtL3.Text
                LTK = 2 * (LTK1 + LTK2 + LTK3)
                Loai_Thep = 5
            ElseIf Thep_loai6.Checked Then
                LTK1 = txtL1.Text
                LTK2 = txtL2.Text
                LTK3 = 0
                ' Math.PI is a Double, so this product is computed in Double and converted back to
                ' Decimal when it is assigned to LTK.
                LTK = Math.PI * LTK1 + 2 * LTK2
                Loai_Thep = 6
            ElseIf Thep_loai2.Checked Then
                LTK1 = txtL1.Text
                LTK2 = txtL2.Text
                LTK3 = 0
                LTK = LTK1 + LTK2
                Loai_Thep = 2
            ElseIf Thep_loai3.Checked Then
                LTK1 = txtL1.Text
                LTK2 = txtL2.Text
                LTK3 = txtL3.Text
                LTK = LTK1 + LTK2 + LTK3
                Loai_Thep = 3
            Else
                LTK1 = txtL1.Text
                LTK2 = 0
                LTK3 = 0
                LTK = LTK1
                Loai_Thep = 1
            End If

            SH_thep = so_hieu_thep.Text
            SL_thep = slthep.Text
            DK_thep = dkthep.Text
            ' Passes the three segment values, the mark, the count, the diameter and the type code
            ' along with the picked point; these are the seven values the takeoff commands read
            ' back from xdata.
            Add_Line_With_XData_Detail(0, 0, 0, 200, LTK1, LTK2, LTK3, SH_thep, SL_thep, DK_thep, Loai_Thep, pt.X, pt.Y)
            ' Chr(37) twice followed by "c" gives "%%c", the AutoCAD text code for the diameter
            ' symbol. For mark 3, count 2, diameter 12 and LTK 1500.4 the result is "(3) 2%%c12
            ' L=1500". Math.Round on a Decimal rounds halves to even, so 1500.5 also gives 1500.
            Dim Text_Detail As String = "(" & CStr(SH_thep) & ") " & CStr(SL_thep) & Chr(37) & Chr(37) & "c" & CStr(DK_thep) & " L=" & CStr(Math.Round(LTK, 0))
            ' This is the same label without the mark prefix; it is the one drawn, and the mark is
            ' passed separately.
            Dim Text_Detai2 As String = CStr(SL_thep) & Chr(37) & Chr(37) & "c" & CStr(DK_thep) & " L=" & CStr(Math.Round(LTK, 0))
            Dim Text_h1 As Decimal = TextBox1.Text
            ' TextBox1 supplies the text height and is passed twice, together with the layer names
            ' and the picked point as the base.
            KHT_tren_phai_detail(0, 0, 0, "LA.DIM", Text_h1, Text_Detai2, CStr(SH_thep), Text_h1, 0.7, "LA.TEXT", pt.X, pt.Y)
        End If

        ' These lines sit after End If, so the closing message and the settings save also run when
        ' only the empty-L1 message was shown.
        Dim ad As Editor
        ad = Application.DocumentManager.MdiActiveDocument.Editor
        ad.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
        ' Saving here lets the next main_detail_Load restore the same type, lengths, mark, count
        ' and diameter.
        RegistryHelper_lanhto.SaveAllSettings("vallaVan\Detail_Thep", Me)
        Return
    End Sub

    Private Sub Thong_Ke_Click(sender As Object, e As EventArgs) Handles Thong_Ke.Click
        '++++++++++++++++++check bản quyền và thông kê thép Detail ++++++++++++++++++++++++++++
        Dim koiemtra As Boolean
        ' When Kiem_Tra_Ban_Quyen99 returns True, the form is hidden, the takeoff runs with this
        ' instance's controls and the form is closed. Otherwise a fresh Active_main dialog is
        ' shown modally and this form stays open.
        Dim ban_quyen As New Active_main()
        koiemtra = ban_quyen.Kiem_Tra_Ban_Quyen99()
        If koiemtra = True Then
            Hide()                   ' ẩn form main_detail
            THONGKE_DETAIL_THEP()
            Me.Close()

            Dim ad As Editor
            ad = Application.DocumentManager.MdiActiveDocument.Editor
            ad.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
            Return
        Else
            Dim ban_quyen02New As New Active_main()
            Application.ShowModalDialog(ban_quyen02New)
        End If

    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Call Tang_So()
    End Sub
    ''' <summary>
    ''' Increments the mark number. The text passes through CSng into an Integer, so "7" becomes
    ''' "8", while "2.5" first rounds to even as 2 and then becomes "3"; empty or non-numeric text
    ''' raises a conversion error.
    ''' </summary>
    Sub Tang_So()
        Dim so_thep_new As Integer
        so_thep_new = CSng(so_hieu_thep.Text)
        so_thep_new = so_thep_new + 1
        so_hieu_thep.Text = so_thep_new
    End Sub

    Private Sub Chieu_dai_Click(sender As Object, e As EventArgs) Handles Chieu_dai.Click
        ' The form stays hidden while the user picks curves and is shown again on every exit path.
        Hide()
        Dim qrLen As Decimal
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Đối tượng có thể tham gia tính tổng chiều dài
        Dim curveList As New SelectionFilter(
        {
            New TypedValue(DxfCode.Operator, "<OR"),
            New TypedValue(DxfCode.Start, "ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,SPLINE"),
            New TypedValue(DxfCode.Operator, "<AND"),
            New TypedValue(DxfCode.Start, "POLYLINE"),
            New TypedValue(DxfCode.Operator, "<NOT"),
            New TypedValue(DxfCode.Operator, "&"),
            New TypedValue(DxfCode.Int16, 112),
            New TypedValue(DxfCode.Operator, "NOT>"),
            New TypedValue(DxfCode.Operator, "AND>"),
            New TypedValue(DxfCode.Operator, "OR>")
        })

        ' Yêu cầu chọn
        Dim curvesSelectionPromptResult As PromptSelectionResult = ed.GetSelection(curveList)

        ' A cancelled or failed pick shows the form again and leaves txtL1 unchanged.
        If curvesSelectionPromptResult.Status <> PromptStatus.OK Then
            Show()
            Return
        End If

        ' Each length is GetDistanceAtParameter(EndParam), the distance along the curve from its
        ' start to its end parameter. Grouping by type name and then summing gives the same total
        ' as a plain sum; for example, lines of 1000.4 and 500.3 total 1500.7, which is written as
        ' 1501.
        Using t As Transaction = db.TransactionManager.StartTransaction()
            ' Tạo danh sách curve từ các đối tượng đã chọn
            Dim curves = From so In
                         curvesSelectionPromptResult.Value.Cast(Of SelectedObject)() Select CType(t.GetObject(so.ObjectId, OpenMode.ForRead), Curve)
            ' Nhóm các curve cùng loại và cộng chiều dài
            Dim curveLengthsDictionary As Dictionary(Of String, Double) = curves.
                ToLookup(Function(curve) curve.[GetType]().Name, Function(curve) curve.GetDistanceAtParameter(curve.EndParam)).
                ToDictionary(Function(group) group.Key, Function(group) group.Sum())
            ' Tính tổng chiều dài các curve
            qrLen = CDec(curveLengthsDictionary.Values.Sum())
            ' The commit only ends the transaction; the curves were opened for reading and nothing
            ' was changed.
            t.Commit()
        End Using
        '' Show tổng Length cho người dùng
        txtL1.Text = Math.Round(Math.Abs(qrLen))

        Show()
    End Sub

    ''' <summary>
    ''' A simpler placement that recognises only types 2 and 3 and treats anything else as type 1.
    ''' It adds the segments plainly and writes one text line with AddTextok instead of the leader
    ''' label.
    ''' </summary>
    <CommandMethod("DATA_DETAIL")>
    Sub DATA_DETAIL()
        Dim Loai_Thep As Integer
        If Thep_loai2.Checked Then
            Loai_Thep = 2
        ElseIf Thep_loai3.Checked Then
            Loai_Thep = 3
        Else
            Loai_Thep = 1
        End If

        Khoi_Tao_Moi_Truong_Do_Hoa()
        Create_Dim_Style_Sub()

        ' SYS_GET_OUT2 is not checked after this pick, so the text is placed at whatever pt holds
        ' afterwards.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt thông tin thép")

        Dim LTK1, LTK2, LTK3 As Decimal

        If Thep_loai2.Checked Then
            LTK1 = txtL1.Text
            LTK2 = txtL2.Text
            LTK3 = 0
        ElseIf Thep_loai3.Checked Then
            LTK1 = txtL1.Text
            LTK2 = txtL2.Text
            LTK3 = txtL3.Text
        Else
            LTK1 = txtL1.Text
            LTK2 = 0
            LTK3 = 0
        End If

        Dim SH_thep As Decimal
        Dim SL_thep As Decimal
        Dim DK_thep As Decimal
        SH_thep = so_hieu_thep.Text
        SL_thep = slthep.Text
        DK_thep = dkthep.Text
        ' Attaches the same seven values as btnVe_Click does, so the takeoff commands can read
        ' lines placed by either path.
        Add_Line_With_XData_Detail(0, 0, 0, 200, LTK1, LTK2, LTK3, SH_thep, SL_thep, DK_thep, Loai_Thep, pt.X, pt.Y)
        Dim LTKD As Decimal
        LTKD = LTK1 + LTK2 + LTK3
        ' For mark 3, count 2, diameter 12 and type-2 lengths 1000 and 500, this gives "(3) 2d12
        ' L=1500".
        Dim Text_Detail As String = "(" & CStr(SH_thep) & ") " & CStr(SL_thep) & "d" & CStr(DK_thep) & " L=" & CStr(LTKD)
        Dim Text_h1 As Decimal = TextBox1.Text
        AddTextok(0, 0, Text_Detail, Text_h1, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
    End Sub


    ''' <summary>
    ''' Works in two phases: it reads and groups the xdata from the selected lines, then picks a
    ''' point and draws one table row per group.
    ''' </summary>
    <CommandMethod("THONGKE_DETAIL_THEP")>
    Public Sub THONGKE_DETAIL_THEP()
        ' With On Error Resume Next, a failing statement is skipped and execution continues at the
        ' next one, so an unreadable value leaves its default instead of stopping the command.
        On Error Resume Next
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        ' Any status other than OK ends the command before the shared list is touched.
        Dim prs As PromptSelectionResult = ed.GetSelection()
        If prs.Status = PromptStatus.OK Then
        ElseIf prs.Status = PromptStatus.Cancel Then
            Exit Sub
        Else
            Exit Sub
        End If

        Dim ss As SelectionSet = prs.Value
        If ss.Count = 0 Then
            Exit Sub
        End If

        ' Resetting the counter starts a fresh grouping; new entries are written at index 1 and
        ' above.
        thong_ke_num_dt = 0
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            For Each selectedObj As SelectedObject In ss
                Dim oEnt As Entity = DirectCast(acTrans.GetObject(selectedObj.ObjectId, OpenMode.ForRead), Entity)
                ' Only entities whose runtime type name is exactly "Line" are counted; all other
                ' selected objects are ignored.
                If oEnt.[GetType]().Name = "Line" Then
                    Dim ColumnLine As Line = DirectCast(oEnt, Line)
                    Dim StartP As Point3d = ColumnLine.StartPoint
                    Dim Endp As Point3d = ColumnLine.EndPoint
                    ' All seven values start at 0, and 0 is what stays for any application name
                    ' that has no xdata on the line.
                    Dim dai_thep1, dai_thep2, dai_thep3, sh_thep, sl_thep, dk_thep, loai_thep As Decimal
                    dai_thep1 = 0
                    dai_thep2 = 0
                    dai_thep3 = 0
                    sh_thep = 0
                    sl_thep = 0
                    dk_thep = 0
                    loai_thep = 0
                    Dim dbObj As DBObject = acTrans.GetObject(ColumnLine.ObjectId, OpenMode.ForRead)

                    Dim xData As ResultBuffer
                    ' Each of the application names XData_dtApp1 to XData_dtApp7 carries one
                    ' value. Only items with group code 1070, the 16-bit integer xdata code, are
                    ' taken, and if several occur the last one wins.
                    xData = dbObj.GetXDataForApplication(XData_dtApp1)
                    If (xData IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dai_thep1 = tv.Value
                            End If
                        End While
                    End If

                    Dim xData1 As ResultBuffer
                    xData1 = dbObj.GetXDataForApplication(XData_dtApp2)
                    If (xData1 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData1.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dai_thep2 = tv.Value
                            End If
                        End While
                    End If

                    Dim xData2 As ResultBuffer
                    xData2 = dbObj.GetXDataForApplication(XData_dtApp3)
                    If (xData2 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData2.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dai_thep3 = tv.Value
                            End If
                        End While
                    End If

                    Dim xData3 As ResultBuffer
                    xData3 = dbObj.GetXDataForApplication(XData_dtApp4)
                    If (xData3 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData3.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                sh_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim xData4 As ResultBuffer
                    xData4 = dbObj.GetXDataForApplication(XData_dtApp5)
                    If (xData4 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData4.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                sl_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim xData5 As ResultBuffer
                    xData5 = dbObj.GetXDataForApplication(XData_dtApp6)
                    If (xData5 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData5.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dk_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim xData6 As ResultBuffer
                    xData6 = dbObj.GetXDataForApplication(XData_dtApp7)
                    If (xData6 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData6.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                loai_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim kiemtra As Boolean = False
                    ' A linear search over indexes 0 to thong_ke_num_dt. A line that matches all
                    ' seven values of an entry adds 1 to that entry's soluong_dt; for example,
                    ' three lines with identical values give one entry whose soluong_dt is 3.
                    For a As Decimal = 0 To thong_ke_num_dt
                        If dai_thep1 = thong_ke_list_dt(a).dai_thep1 And dai_thep2 = thong_ke_list_dt(a).dai_thep2 And dai_thep3 = thong_ke_list_dt(a).dai_thep3 And sh_thep = thong_ke_list_dt(a).sh_thep And sl_thep = thong_ke_list_dt(a).sl_thep And dk_thep = thong_ke_list_dt(a).dk_thep And loai_thep = thong_ke_list_dt(a).Loai_thep Then
                            thong_ke_list_dt(a).soluong_dt = thong_ke_list_dt(a).soluong_dt + 1
                            kiemtra = True
                            Exit For
                        End If
                    Next a

                    ' When no entry matches, a new entry is appended with a count of 1.
                    If kiemtra = False Then
                        thong_ke_num_dt = thong_ke_num_dt + 1
                        thong_ke_list_dt(thong_ke_num_dt).dai_thep1 = dai_thep1
                        thong_ke_list_dt(thong_ke_num_dt).dai_thep2 = dai_thep2
                        thong_ke_list_dt(thong_ke_num_dt).dai_thep3 = dai_thep3
                        thong_ke_list_dt(thong_ke_num_dt).sh_thep = sh_thep
                        thong_ke_list_dt(thong_ke_num_dt).sl_thep = sl_thep
                        thong_ke_list_dt(thong_ke_num_dt).dk_thep = dk_thep
                        thong_ke_list_dt(thong_ke_num_dt).loai_thep = loai_thep
                        thong_ke_list_dt(thong_ke_num_dt).soluong_dt = 1
                    End If
                End If
            Next
        End Using
        ' The table's reference point is picked only after grouping; cancelling here draws
        ' nothing.
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")
        If SYS_GET_OUT2 = True Then
            Exit Sub
        End If
        '' đặt chữ
        If thong_ke_num_dt > 0 Then
            ' Row n is 90 units tall and its bottom lies at pt.Y - 90n, so row 1 is at pt.Y - 90
            ' and row 2 at pt.Y - 180.
            For n As Decimal = 1 To thong_ke_num_dt

                Dim CCList() As Decimal =
                {
                thong_ke_list_dt(n).dai_thep1,
                thong_ke_list_dt(n).dai_thep2,
                thong_ke_list_dt(n).dai_thep3,
                thong_ke_list_dt(n).sh_thep,
                thong_ke_list_dt(n).sl_thep,
                thong_ke_list_dt(n).dk_thep,
                thong_ke_list_dt(n).loai_thep,
                thong_ke_list_dt(n).soluong_dt
                }
                ' CCList order: indexes 0 to 2 are the segments, 3 the mark, 4 the slthep count, 5
                ' the diameter, 6 the type code and 7 the number of matching lines.
                Dim LTK1, LTK2, LTK3, sh, sl, dk, k, q As Decimal
                LTK1 = CCList(0)
                LTK2 = CCList(1)
                LTK3 = CCList(2)
                sh = CCList(3)
                sl = CCList(4)
                dk = CCList(5)
                k = CCList(6)
                q = CCList(7)

                On Error Resume Next
                Dim pt1, pt2, pt3 As Decimal
                pt1 = pt.X
                pt2 = pt.Y - 90 * n
                pt3 = pt.Y - 90

                ' Called before the header on every row, but the header block TIEUDE.BTKD is
                ' inserted only for row 1, offset by (-150, 440) from (pt.X, pt.Y - 90).
                NewProject("TIEUDE.BTKD", "Data\Template.dwg")

                If n = 1 Then
                    Insert_Block1(-150, 440, "TIEUDE.BTKD", pt1, pt3)
                End If
                ' Vertical dividers at X offsets -150, 0, 100, 705, 830, 1050, 1175, 1300, 1520
                ' and 1740 span the row's 90-unit height.
                Addline1(-150, 90, -150, 0, "LA.BT", pt1, pt2)
                Addline1(0, 90, 0, 0, "LA.BT", pt1, pt2)
                Addline1(100, 90, 100, 0, "LA.BT", pt1, pt2)
                Addline1(705, 90, 705, 0, "LA.BT", pt1, pt2)
                Addline1(830, 90, 830, 0, "LA.BT", pt1, pt2)
                Addline1(1050, 90, 1050, 0, "LA.BT", pt1, pt2)
                Addline1(1175, 90, 1175, 0, "LA.BT", pt1, pt2)
                Addline1(1300, 90, 1300, 0, "LA.BT", pt1, pt2)
                Addline1(1520, 90, 1520, 0, "LA.BT", pt1, pt2)
                Addline1(1740, 90, 1740, 0, "LA.BT", pt1, pt2)
                ' Each row gets a bottom edge only over the spans 0 to 100 and 705 to 1740; the
                ' spans -150 to 0 and 100 to 705 are closed only by the full-width line below.
                Addline1(0, 0, 100, 0, "LA.BT", pt1, pt2)
                Addline1(705, 0, 1740, 0, "LA.BT", pt1, pt2)
                ' The full-width line lies at pt.Y - 90 times thong_ke_num_dt, the bottom of the
                ' last row; for 3 groups that is pt.Y - 270. The same coordinates are passed on
                ' every iteration.
                Addline1(-150, 0, 1740, 0, "LA.BT", pt1, pt3 - (thong_ke_num_dt - 1) * 90)

                ' The weight is length times (slthep count times matching lines) times this factor
                ' times the diameter squared. For length 1000, count 2, 3 lines and diameter 10,
                ' the result is 1000 x 6 x 100 x 0.0000061654, about 3.70 after rounding to 2
                ' places.
                Dim TrongLuongThep As Decimal = 7850 * Math.PI / 4 / 1000000000
                ' The type code picks both the length formula, which matches btnVe_Click, and the
                ' row writer; a code outside 1 to 6 gets grid lines but no row text.
                If CCList(6) = 1 Then

                    Dim LTK_1 As Decimal = CCList(0)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)

                    Add_TK_Type1_Ex_MD(pt1, pt2, CCList(3), CCList(0), CCList(5), CCList(4), CCList(7))


                ElseIf CCList(6) = 2 Then

                    Dim LTK_1 As Decimal = CCList(0) + CCList(1)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)
                    Add_TK_Type5_Ex_MD(pt1, pt2, CCList(3), CCList(0), CCList(1), CCList(5), CCList(4), CCList(7))

                ElseIf CCList(6) = 3 Then

                    Dim LTK_1 As Decimal = CCList(0) + CCList(1) + CCList(2)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)
                    Add_TK_Type8_Ex_MD(pt1, pt2, CCList(3), CCList(0), CCList(1), CCList(2), CCList(5), CCList(4), CCList(7))

                ElseIf CCList(6) = 4 Then
                    Dim LTK_1 As Decimal = CCList(0) + 2 * CCList(1)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)
                    Add_TK_Type3333_Ex(pt1, pt2, CCList(3), CCList(0), CCList(1), CCList(5), CCList(4), CCList(7))

                ElseIf CCList(6) = 5 Then

                    Dim LTK_1 As Decimal = (CCList(0) + CCList(1) + CCList(2)) * 2
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)
                    Add_TK_Type13_Ex_MD(pt1, pt2, CCList(3), CCList(0), CCList(1), CCList(2), CCList(5), CCList(4), CCList(7))

                ElseIf CCList(6) = 6 Then

                    ' For type 6 the first value is the diameter D, so the length is pi*D + 2M.
                    Dim LTK_1 As Decimal = Math.PI * CCList(0) + 2 * CCList(1)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)
                    Add_TK_Type15_Ex_Thep_dai_tron(pt1, pt2, CCList(3), CCList(0), CCList(1), CCList(5), CCList(4), CCList(7))

                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Performs the same reading, grouping and grid as THONGKE_DETAIL_THEP, but has row writers
    ''' only for types 1 to 3; groups of types 4 to 6 get grid lines without row text.
    ''' </summary>
    <CommandMethod("THONGKE_DETAIL_THEP1")>
    Public Sub THONGKE_DETAIL_THEP1()
        On Error Resume Next
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Dim prs As PromptSelectionResult = ed.GetSelection()
        If prs.Status = PromptStatus.OK Then
        ElseIf prs.Status = PromptStatus.Cancel Then
            Exit Sub
        Else
            Exit Sub
        End If

        Dim ss As SelectionSet = prs.Value
        If ss.Count = 0 Then
            Exit Sub
        End If

        ' This shares thong_ke_list_dt and thong_ke_num_dt with THONGKE_DETAIL_THEP, so running
        ' either command replaces the other's grouping.
        thong_ke_num_dt = 0
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            For Each selectedObj As SelectedObject In ss
                Dim oEnt As Entity = DirectCast(acTrans.GetObject(selectedObj.ObjectId, OpenMode.ForRead), Entity)
                If oEnt.[GetType]().Name = "Line" Then
                    Dim ColumnLine As Line = DirectCast(oEnt, Line)
                    Dim StartP As Point3d = ColumnLine.StartPoint
                    Dim Endp As Point3d = ColumnLine.EndPoint
                    Dim dai_thep1, dai_thep2, dai_thep3, sh_thep, sl_thep, dk_thep, loai_thep As Decimal
                    dai_thep1 = 0
                    dai_thep2 = 0
                    dai_thep3 = 0
                    sh_thep = 0
                    sl_thep = 0
                    dk_thep = 0
                    loai_thep = 0
                    Dim dbObj As DBObject = acTrans.GetObject(ColumnLine.ObjectId, OpenMode.ForRead)

                    Dim xData As ResultBuffer
                    xData = dbObj.GetXDataForApplication(XData_dtApp1)
                    If (xData IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dai_thep1 = tv.Value
                            End If
                        End While
                    End If

                    Dim xData1 As ResultBuffer
                    xData1 = dbObj.GetXDataForApplication(XData_dtApp2)
                    If (xData1 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData1.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dai_thep2 = tv.Value
                            End If
                        End While
                    End If

                    Dim xData2 As ResultBuffer
                    xData2 = dbObj.GetXDataForApplication(XData_dtApp3)
                    If (xData2 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData2.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dai_thep3 = tv.Value
                            End If
                        End While
                    End If

                    Dim xData3 As ResultBuffer
                    xData3 = dbObj.GetXDataForApplication(XData_dtApp4)
                    If (xData3 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData3.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                sh_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim xData4 As ResultBuffer
                    xData4 = dbObj.GetXDataForApplication(XData_dtApp5)
                    If (xData4 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData4.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                sl_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim xData5 As ResultBuffer
                    xData5 = dbObj.GetXDataForApplication(XData_dtApp6)
                    If (xData5 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData5.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                dk_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim xData6 As ResultBuffer
                    xData6 = dbObj.GetXDataForApplication(XData_dtApp7)
                    If (xData6 IsNot Nothing) Then
                        Dim tvs As ResultBufferEnumerator
                        tvs = xData6.GetEnumerator()
                        While tvs.MoveNext()
                            Dim tv As TypedValue
                            tv = tvs.Current()
                            If tv.TypeCode = 1070 Then
                                loai_thep = tv.Value
                            End If
                        End While
                    End If

                    Dim kiemtra As Boolean = False
                    For a As Decimal = 0 To thong_ke_num_dt
                        If dai_thep1 = thong_ke_list_dt(a).dai_thep1 And dai_thep2 = thong_ke_list_dt(a).dai_thep2 And dai_thep3 = thong_ke_list_dt(a).dai_thep3 And sh_thep = thong_ke_list_dt(a).sh_thep And sl_thep = thong_ke_list_dt(a).sl_thep And dk_thep = thong_ke_list_dt(a).dk_thep And loai_thep = thong_ke_list_dt(a).Loai_thep Then
                            thong_ke_list_dt(a).soluong_dt = thong_ke_list_dt(a).soluong_dt + 1
                            kiemtra = True
                            Exit For
                        End If
                    Next a

                    If kiemtra = False Then
                        thong_ke_num_dt = thong_ke_num_dt + 1
                        thong_ke_list_dt(thong_ke_num_dt).dai_thep1 = dai_thep1
                        thong_ke_list_dt(thong_ke_num_dt).dai_thep2 = dai_thep2
                        thong_ke_list_dt(thong_ke_num_dt).dai_thep3 = dai_thep3
                        thong_ke_list_dt(thong_ke_num_dt).sh_thep = sh_thep
                        thong_ke_list_dt(thong_ke_num_dt).sl_thep = sl_thep
                        thong_ke_list_dt(thong_ke_num_dt).dk_thep = dk_thep
                        thong_ke_list_dt(thong_ke_num_dt).loai_thep = loai_thep
                        thong_ke_list_dt(thong_ke_num_dt).soluong_dt = 1
                    End If
                End If
            Next
        End Using
        ' As in THONGKE_DETAIL_THEP, cancelling this pick keeps the grouped data but draws no
        ' table.
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")
        If SYS_GET_OUT2 = True Then
            Exit Sub
        End If
        '' đặt chữ
        If thong_ke_num_dt > 0 Then
            For n As Decimal = 1 To thong_ke_num_dt

                Dim CCList() As Decimal =
                {
                thong_ke_list_dt(n).dai_thep1,
                thong_ke_list_dt(n).dai_thep2,
                thong_ke_list_dt(n).dai_thep3,
                thong_ke_list_dt(n).sh_thep,
                thong_ke_list_dt(n).sl_thep,
                thong_ke_list_dt(n).dk_thep,
                thong_ke_list_dt(n).loai_thep,
                thong_ke_list_dt(n).soluong_dt
                }
                Dim LTK1, LTK2, LTK3, sh, sl, dk, k, q As Decimal
                LTK1 = CCList(0)
                LTK2 = CCList(1)
                LTK3 = CCList(2)
                sh = CCList(3)
                sl = CCList(4)
                dk = CCList(5)
                k = CCList(6)
                q = CCList(7)

                On Error Resume Next
                Dim pt1, pt2, pt3 As Decimal
                pt1 = pt.X
                pt2 = pt.Y - 90 * n
                pt3 = pt.Y - 90

                NewProject("TIEUDE.BTKD", "Data\Template.dwg")

                If n = 1 Then
                    Insert_Block1(-150, 440, "TIEUDE.BTKD", pt1, pt3)
                End If
                Addline1(-150, 90, -150, 0, "LA.BT", pt1, pt2)
                Addline1(0, 90, 0, 0, "LA.BT", pt1, pt2)
                Addline1(100, 90, 100, 0, "LA.BT", pt1, pt2)
                Addline1(705, 90, 705, 0, "LA.BT", pt1, pt2)
                Addline1(830, 90, 830, 0, "LA.BT", pt1, pt2)
                Addline1(1050, 90, 1050, 0, "LA.BT", pt1, pt2)
                Addline1(1175, 90, 1175, 0, "LA.BT", pt1, pt2)
                Addline1(1300, 90, 1300, 0, "LA.BT", pt1, pt2)
                Addline1(1520, 90, 1520, 0, "LA.BT", pt1, pt2)
                Addline1(1740, 90, 1740, 0, "LA.BT", pt1, pt2)
                Addline1(0, 0, 100, 0, "LA.BT", pt1, pt2)
                Addline1(705, 0, 1740, 0, "LA.BT", pt1, pt2)
                Addline1(-150, 0, 1740, 0, "LA.BT", pt1, pt3 - (thong_ke_num_dt - 1) * 90)

                Dim TrongLuongThep As Decimal = 7850 * Math.PI / 4 / 1000000000
                If CCList(6) = 1 Then

                    Dim LTK_1 As Decimal = CCList(0)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)

                    Add_TK_Type1_Ex_MD(pt1, pt2, CCList(3), CCList(0), CCList(5), CCList(4), CCList(7))


                ElseIf CCList(6) = 2 Then

                    Dim LTK_1 As Decimal = CCList(0) + CCList(1)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)
                    Add_TK_Type5_Ex_MD(pt1, pt2, CCList(3), CCList(0), CCList(1), CCList(5), CCList(4), CCList(7))

                ElseIf CCList(6) = 3 Then

                    Dim LTK_1 As Decimal = CCList(0) + CCList(1) + CCList(2)
                    Dim KL_1 As Decimal = Math.Round(LTK_1 * (CCList(4) * CCList(7)) * TrongLuongThep * CCList(5) ^ 2, 2)
                    Add_TK_Type8_Ex_MD(pt1, pt2, CCList(3), CCList(0), CCList(1), CCList(2), CCList(5), CCList(4), CCList(7))

                End If

            Next

        End If
    End Sub

    <CommandMethod("VD1")>
    Public Sub DocHelp123()

        ' Sets color index 3 on every selected entity, opening each one for write inside a single
        ' transaction that is committed after the loop. Cancelling exits inside Using, which
        ' disposes the transaction without changes.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using t As Transaction = db.TransactionManager.StartTransaction
            Dim psr As PromptSelectionResult = doc.Editor.GetSelection()
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet = psr.Value
                For Each objID As SelectedObject In ss
                    If Not IsDBNull(objID) Then
                        Dim dbObj As Entity = t.GetObject(objID.ObjectId, OpenMode.ForWrite)
                        If Not IsDBNull(dbObj) Then
                            dbObj.ColorIndex = 3
                        End If
                    End If
                Next
                t.Commit()
            Else
                Exit Sub
            End If
        End Using
    End Sub

    <CommandMethod("CLL")>
    Public Sub ExtendLines1()
        ' For each selected line, computes its 2D length rounded to whole units. At 11700 or more
        ' the line is replaced by two lines; otherwise it is only dimensioned end to end with
        ' offsets 0, -100, 0.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor
        Dim selectLines = SelectLines(ed, vbLf & "Select lines to extend: ")

        ' If user changed their mind
        If selectLines Is Nothing Then Return

        Using t As Transaction = db.TransactionManager.StartTransaction
            For Each objID As SelectedObject In selectLines
                ' Lines are opened for write so that long ones can be erased.
                Dim line As Line = t.GetObject(objID.ObjectId, OpenMode.ForWrite)

                Dim startPt = line.StartPoint
                Dim endPt = line.EndPoint
                Dim Dai_cu As Decimal = Math.Round((((startPt.X - endPt.X) ^ 2 + (startPt.Y - endPt.Y) ^ 2) ^ 0.5), 0)
                Dim XX1 As Decimal = startPt.X
                Dim YY1 As Decimal = startPt.Y
                Dim XX2 As Decimal = endPt.X
                Dim YY2 As Decimal = endPt.Y

                ' The replacement lines always run in +X from the start point, whatever the
                ' original direction. A 15000 line starting at (0,0) gives one line from 0 to
                ' 11700 at Y 0 and a second from 11100 to 15000 at Y 100, overlapping by 600, with
                ' a dimension over the first.
                If Dai_cu >= 11700 Then
                    line.Erase(True)
                    Addline0(XX1, YY1, XX1 + 11700, YY1, "LA.BT")
                    Addline0(XX1 + 11700 - 600, YY1 + 100, XX1 + Dai_cu, YY1 + 100, "LA.BT")

                    AddDimDetail_Fa(XX1, YY1, XX1 + 11700, YY1, 0, -100, 0)
                Else

                    AddDimDetail_Fa(XX1, YY1, XX2, YY2, 0, -100, 0)
                End If

            Next
            ' The commit makes the erasures permanent; without it, the long lines would stay.
            t.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Prompts with msg, or with a default when msg is empty, and filters the pick to LINE
    ''' entities. It returns Nothing on cancel or an empty result, which ExtendLines1 treats as a
    ''' signal to stop.
    ''' </summary>
    Private Function SelectLines(ed As Editor, msg As String) As SelectionSet
        ' Create options to select lines
        Dim selectLinesOptions = New PromptSelectionOptions()
        ' Assign a message to the option MessageForAdding
        selectLinesOptions.MessageForAdding =
            If(String.IsNullOrEmpty(msg),
               vbLf & "Select lines: ", msg)
        ' Create a filter for line
        Dim values = New TypedValue(0) _
      {
          New TypedValue(CInt(DxfCode.Start), "LINE")
      }
        Dim filter = New SelectionFilter(values)
        Dim result As PromptSelectionResult = ed.GetSelection(selectLinesOptions, filter)
        If result.Status = PromptStatus.OK AndAlso result.Value.Count > 0 Then
            Return result.Value
        End If
        Return Nothing
    End Function

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link as visited and opens a fixed web address with the system's default
        ' handler.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=exampleVid01")
    End Sub


    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Opens link_WB with the default handler; the three other picture handlers do the same
        ' with their own link fields.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub
    ''' <summary>
    ''' initialSize is shared by all four picture boxes and holds the size saved by the last
    ''' MouseEnter, so a restore is right only when each leave follows its own enter.
    ''' </summary>
    Dim initialSize As Size
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Grows each side by 10%. The fractions convert to Integer with round-half-even, so 40 x
        ' 40 becomes 44 x 44, while a width of 45 grows by 4 because 4.5 rounds to 4.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)  ' tăng 10%

    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Restores the size saved on entry, undoing the 10% growth.
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)  ' tăng 10%
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)  ' tăng 10%
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)  ' tăng 10%
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
End Class
