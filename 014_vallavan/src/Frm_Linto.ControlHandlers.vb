' Handles events for the Frm_Linto form: dragging it by Panel1 within the virtual screen, minimise
' and close, link pictures that grow on hover, and three radio buttons that switch between member
' types and their input fields. Lay_STT_lanhto asks the user to pick polylines tagged with
' MELRONIA_VALLAVAN xdata and groups identical members. Inside one transaction it writes an LT-n
' or LOV-n label beside each picked curve and builds a four-section quantity table: formwork,
' concrete, reinforcement and plastering. Button2 fills the Data123 grid from
' THONGKELANHTO_VALLAVAN.Lay_Khoi_luong_lanhto. The two export buttons copy that grid or call
' Xuat_tl_excel_ltov only when Kiem_Tra_Ban_Quyen99 is True; otherwise they show Active_main.
' Dragging needs MouseDown to run before MouseMove, because MouseDown sets drag, dragCursor and
' dragForm.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

Partial Class Frm_Linto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clearing drag makes later MouseMove events leave the form where it is until the next
    ''' MouseDown.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub

    ''' <summary>
    ''' Moves the form by the distance the cursor has travelled since MouseDown, then clamps it so
    ''' the form stays inside the virtual screen's width and height measured from 0,0. Example: form
    ''' at (100,50), cursor pressed at (300,200) and now at (320,190) gives an offset of (20,-10)
    ''' and a new location of (120,40).
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        Dim w As Integer = SystemInformation.VirtualScreen.Width
        Dim h As Integer = SystemInformation.VirtualScreen.Height

        If drag Then
            Dim mouca As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim mouce As Point = Point.Add(dragForm, New Size(mouca))
            If mouce.X < 0 Then mouce.X = 0
            If mouce.Y < 0 Then mouce.Y = 0
            ' The right and bottom checks run after the left and top ones, so for a form wider
            ' than the screen they win and X ends as w - Width.
            If mouce.X + Me.Width > w Then mouce.X = w - Me.Width
            If mouce.Y + Me.Height > h Then mouce.Y = h - Me.Height
            Me.Location = mouce
        End If
    End Sub

    ''' <summary>
    ''' Saves the starting cursor and form positions that MouseMove measures against; drag stays
    ''' True until MouseUp.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        drag = True                     ' bắt đầu dịch chuyển
        dragCursor = Cursor.Position      'Vị trị chuột ban đầu
        dragForm = Me.Location         'Vị trí form ban đầu
    End Sub

    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each radio button's CheckedChanged fires both for the button being unchecked and for the one
    ''' being checked. hinh_anh_lanhto reads the current Checked states, so either call gives the
    ''' same layout.
    ''' </summary>
    Private Sub R_lanhto_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Ra_melronia.CheckedChanged
        hinh_anh_lanhto()
    End Sub

    Private Sub R_o_vang_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Ra_o_vang.CheckedChanged
        hinh_anh_lanhto()
    End Sub

    ''' <summary>
    ''' Marks the link as visited and opens a fixed playlist address with the shell's default
    ''' handler.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://videos.example/playlist?list=huong-dan")
    End Sub
    Sub hinh_anh_lanhto()
        ' Writes type code 1, 2 or 3 to txt_melronia. Only type 3 shows the second-width/height and
        ' extra reinforcement inputs. If no radio is checked, nothing changes.
        If Ra_melronia.Checked = True Then
            ' Assigning an Integer to Text relies on VB's implicit conversion, so the box holds
            ' the string "1".
            txt_melronia.Text = 1
            Pic_MelroNia.Visible = True
            Pic_melronia_dung.Visible = False
            Pic_o_Vang.Visible = False
            txtB2.Visible = False
            txtH2.Visible = False
            txtFi3.Visible = False

            txtA3.Visible = False
            txtFi4.Visible = False

            txtA4.Visible = False
            Label9.Visible = False
            Label10.Visible = False
            Label13.Visible = False
            Label14.Visible = False
            Label18.Visible = False
            Label19.Visible = False

            Label20.Visible = False
            Label21.Visible = False
            Label22.Visible = False
            Label23.Visible = False
        ElseIf Ra_melronia_dung.Checked = True Then
            txt_melronia.Text = 2
            Pic_MelroNia.Visible = False
            Pic_melronia_dung.Visible = True
            Pic_o_Vang.Visible = False
            txtB2.Visible = False
            txtH2.Visible = False
            txtFi3.Visible = False

            txtA3.Visible = False
            txtFi4.Visible = False

            txtA4.Visible = False
            Label9.Visible = False
            Label10.Visible = False
            Label13.Visible = False
            Label14.Visible = False
            Label18.Visible = False
            Label19.Visible = False

            Label20.Visible = False
            Label21.Visible = False
            Label22.Visible = False
            Label23.Visible = False
        ElseIf Ra_o_vang.Checked = True Then
            ' Only this branch makes the ô văng picture and the twelve extra labels and six extra
            ' inputs visible.
            txt_melronia.Text = 3
            Pic_MelroNia.Visible = False
            Pic_melronia_dung.Visible = False
            Pic_o_Vang.Visible = True
            txtB2.Visible = True
            txtH2.Visible = True
            txtFi3.Visible = True

            txtA3.Visible = True
            txtFi4.Visible = True

            txtA4.Visible = True
            Label9.Visible = True
            Label10.Visible = True

            Label13.Visible = True
            Label14.Visible = True
            Label18.Visible = True
            Label19.Visible = True

            Label20.Visible = True
            Label21.Visible = True
            Label22.Visible = True
            Label23.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' link_WB, link_FB, link_ZL and link_YTB are each handed to Process.Start, which opens them
    ''' with the system's default handler.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        System.Diagnostics.Process.Start(link_WB)

    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)

    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)

    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)

    End Sub

    ''' <summary>
    ''' All four pictures share the single initialSize field. MouseEnter saves the current size and
    ''' grows each side by 10%, and MouseLeave restores the saved size. Example: 40x40 becomes
    ''' 44x44.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Width * 0.1 is a Double, and VB converts it to Integer for Size by rounding. A picture 4
        ' pixels wide gives 0.4, which rounds to 0 and does not grow.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    ''' <summary>
    ''' Restores whatever initialSize holds; if another picture's MouseEnter ran in between, that is
    ''' the other picture's size.
    ''' </summary>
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

    ''' <summary>
    ''' Ra_melronia_dung refreshes the panel through hinh_anh_lanhto, like the other two radio
    ''' buttons.
    ''' </summary>
    Private Sub R_lanhto_dung_CheckedChanged(sender As Object, e As EventArgs) Handles Ra_melronia_dung.CheckedChanged
        hinh_anh_lanhto()
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
    ''' <summary>
    ''' Works on the active drawing with one selection prompt and one transaction. That transaction
    ''' reads the picked curves and appends label text, and it is committed at the end so the labels
    ''' stay in the drawing.
    ''' </summary>
    Sub Lay_STT_lanhto()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        ' "*POLYLINE" matches every polyline kind. The xdata entries limit the pick to entities
        ' tagged with the MELRONIA_VALLAVAN application.
        Dim rs = ed.GetSelection(New SelectionFilter({New TypedValue(DxfCode.Start, "*POLYLINE"),
                                                      New TypedValue(DxfCode.XDataStart),
                                                      New TypedValue(DxfCode.ExtendedDataRegAppName, "MELRONIA_VALLAVAN")}))
        ' Esc, an empty pick or any other status that is not OK returns before a transaction is
        ' opened.
        If rs.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        Dim db = HostApplicationServices.WorkingDatabase
        Dim allData As New List(Of List(Of String))
        Using t As Transaction = db.TransactionManager.StartTransaction

            ' Opened ForWrite because label DBText entities are appended to the current space
            ' later in this transaction.
            Dim space As BlockTableRecord = TryCast(t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ' One LanhTo_info per picked curve; the lt_ fields used in the quantity formulas below
            ' are read from these objects.
            Dim Collection_DTHT As New List(Of LanhTo_info)
            For Each selid As SelectedObject In rs.Value
                Dim c As Curve = TryCast(t.GetObject(selid.ObjectId, OpenMode.ForRead), Curve)
                ' Entities that are not Curves, or that carry no MELRONIA_VALLAVAN xdata, are skipped
                ' rather than grouped.
                If c Is Nothing OrElse c.GetXDataForApplication("MELRONIA_VALLAVAN") Is Nothing Then Continue For
                Dim ob As New LanhTo_info(c)
                Collection_DTHT.Add(ob)
            Next

            ' Groups members by LanhTo_info.Equals. The first of each group stays in DT_chuan as
            ' its representative, collects every grouped curve in CVS and has Count raised once
            ' per later match. Example: three equal picks give one entry whose Count is raised
            ' twice, with three curves in CVS. Position in DT_chuan plus 1 gives the n in LT-n and
            ' LOV-n.
            Dim DT_chuan As New List(Of LanhTo_info)
            For Each ob In Collection_DTHT
                ' Linear search through the representatives, so grouping time grows with the
                ' square of the number of picks.
                Dim check_lanh As LanhTo_info = (From c In DT_chuan Where c.Equals(ob)).FirstOrDefault
                If check_lanh IsNot Nothing Then
                    check_lanh.Count += 1
                    check_lanh.CVS.Add(ob.Curve)
                    Continue For
                End If
                DT_chuan.Add(ob)
                ' CVS is created only for representatives; a matched duplicate hands its curve to
                ' the representative and is not kept.
                ob.CVS = New DBObjectCollection
                ob.CVS.Add(ob.Curve)
            Next


            Dim newdata As List(Of String)

            ' Header row: number, work item, unit and quantity. Every later row keeps this
            ' four-column shape.
            newdata = New List(Of String)
            newdata.Add("STT")
            newdata.Add("Nội dung công việc")
            newdata.Add("Đơn vị")
            newdata.Add("Khối lượng")
            allData.Add(newdata)

            ' Section 1, formwork in m2. The section row gets its total only after the loop, and
            ' it is added to allData before its detail rows so the total sits above them.
            newdata = New List(Of String)
            newdata.Add("1")
            newdata.Add("Ván khuôn lanh tô, ô văng, giằng tường")
            newdata.Add("m2")
            Dim newdata1 As New List(Of List(Of String))
            Dim tong = 0.0
            For Each lanhto As LanhTo_info In DT_chuan

                Dim newDoData = New List(Of String)

                ' Millimetres become metres, and wall length includes the embedment at both ends:
                ' Ltuong 1200 and NgamTuong 200 give (1200+400)/1000 = 1.6. The Draws.ToStr(…, 2)
                ' results are converted back to Double, and tong adds these converted figures.
                Dim lanhtuong As Double = Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2)
                Dim H1 As Double = Draws.ToStr(lanhto.lt_H1 / 1000, 2)
                Dim H2 As Double = Draws.ToStr(lanhto.lt_H2 / 1000, 2)

                Dim B1 As Double = Draws.ToStr(lanhto.lt_B1 / 1000, 2)
                Dim b2 As Double = Draws.ToStr(lanhto.lt_b2 / 1000, 2)

                '-----Lanh to thuong
                Dim van_khuon_LT As Double = lanhtuong * (B1 + 2 * H1)

                '-----Lanh to vang
                Dim van_khuon_LV As Double = lanhtuong * (B1 + b2 + H1 + H2 + H1 - H2)
                ' Type 3 formwork is L*(B1+b2+H1+H2+H1-H2), which reduces to L*(B1+b2+2*H1); other
                ' types use L*(B1+2*H1). Example: L 1.6, B1 0.22 and H1 0.2 give 1.6*0.62 = 0.992
                ' m2, times Count.
                If Draws.ToStr(lanhto.lt_Loai_LT, 2) = 3 Then
                    newDoData.Add("")
                    ' The text wraps the formula in Count*( … ) only when Count exceeds 1. The
                    ' figure after "=" is computed from the raw dimensions, while tong adds the
                    ' converted variables, so a row figure and the section total can differ in the
                    ' last digit.
                    newDoData.Add("LOV-" & DT_chuan.IndexOf(lanhto) + 1 & ": " & If(lanhto.Count > 1, lanhto.Count & "*(", "") & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2) & "*" & "(" & Draws.ToStr(lanhto.lt_B1 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_b2 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_H2 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & "-" & Draws.ToStr(lanhto.lt_H2 / 1000, 2) & ")" & If(lanhto.Count > 1, ")", "") & " = " & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000 * (lanhto.lt_B1 / 1000 + lanhto.lt_b2 / 1000 + lanhto.lt_H1 / 1000 + lanhto.lt_H2 / 1000 + lanhto.lt_H1 / 1000 - lanhto.lt_H2 / 1000) * lanhto.Count, 2))
                    newDoData.Add("")
                    newDoData.Add("")
                    tong += lanhtuong * (B1 + b2 + H1 + H2 + H1 - H2) * lanhto.Count
                    newdata1.Add(newDoData)
                Else
                    newDoData.Add("")
                    newDoData.Add("LT-" & DT_chuan.IndexOf(lanhto) + 1 & ": " & If(lanhto.Count > 1, lanhto.Count & "*" & "(", "") & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2) & "*" & "(" & Draws.ToStr(lanhto.lt_B1 / 1000, 2) & "+" & 2 & "*" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & ")" & If(lanhto.Count > 1, ")", "") & " = " & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000 * (lanhto.lt_B1 / 1000 + 2 * (lanhto.lt_H1 / 1000)) * lanhto.Count, 2))
                    newDoData.Add("")
                    newDoData.Add("")
                    tong += lanhtuong * (B1 + 2 * H1) * lanhto.Count
                    newdata1.Add(newDoData)
                End If

                ' Every curve in the group gets the same LT-n or LOV-n text, not just the
                ' representative.
                For Each item In lanhto.CVS
                    Dim c = TryCast(item, Curve)
                    If c Is Nothing Then Continue For

                    Dim txt As New DBText
                    txt.Height = 150
                    ' The LA.TEXT layer is used only when the drawing's layer table contains it.
                    If CType(t.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable).Has("LA.TEXT") Then txt.Layer = "LA.TEXT"
                    If lanhto.lt_Loai_LT = 3 Then
                        txt.TextString = "LOV-" & DT_chuan.IndexOf(lanhto) + 1
                    Else
                        txt.TextString = "LT-" & DT_chuan.IndexOf(lanhto) + 1
                    End If
                    ' Placed 200 drawing units to the right of the centre of the curve's bounding
                    ' box, at height 150 and Z 0.
                    txt.Position = New Point3d(0.5 * (c.Bounds.Value.MaxPoint.X + c.Bounds.Value.MinPoint.X) + 200, 0.5 * (c.Bounds.Value.MaxPoint.Y + c.Bounds.Value.MinPoint.Y), 0)
                    space.AppendEntity(txt)
                    t.AddNewlyCreatedDBObject(txt, True)
                Next
            Next

            ' The section total becomes the fourth cell only now, after every group has added to
            ' tong.
            newdata.Add(Draws.ToStr(tong, 2))
            allData.Add(newdata)
            allData.AddRange(newdata1)

            ' Section 2, concrete in m3. Ordinary members are L*B1*H1, and type 3 adds b2*H2.
            ' Example: 1.6*0.22*0.2 = 0.0704 m3 per member.
            newdata = New List(Of String)
            newdata.Add("2")
            newdata.Add("Bê tông lanh tô, ô văng, giằng tường")
            newdata.Add("m3")
            newdata1 = New List(Of List(Of String))
            tong = 0.0
            For Each lanhto As LanhTo_info In DT_chuan

                Dim newDoData = New List(Of String)

                Dim lanhtuong As Double = Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2)
                Dim H1 As Double = Draws.ToStr(lanhto.lt_H1 / 1000, 2)
                Dim H2 As Double = Draws.ToStr(lanhto.lt_H2 / 1000, 2)

                Dim B1 As Double = Draws.ToStr(lanhto.lt_B1 / 1000, 2)
                Dim b2 As Double = Draws.ToStr(lanhto.lt_b2 / 1000, 2)

                '-----Tinh khoi luong
                Dim be_tong_LT As Double = lanhtuong * B1 * H1
                Dim be_tong_LV As Double = lanhtuong * (B1 * H1 + b2 * H2)
                ' The type check compares the Draws.ToStr result with 3, while the labelling loop
                ' compares lt_Loai_LT with 3 directly.
                If Draws.ToStr(lanhto.lt_Loai_LT, 2) = 3 Then
                    newDoData.Add("")
                    newDoData.Add("LOV-" & DT_chuan.IndexOf(lanhto) + 1 & ": " & If(lanhto.Count > 1, lanhto.Count & "*" & "(", "") & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2) & "*" & "(" & Draws.ToStr(lanhto.lt_B1 / 1000, 2) & "*" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_b2 / 1000, 2) & "*" & Draws.ToStr(lanhto.lt_H2 / 1000, 2) & ")" & If(lanhto.Count > 1, ")", "") & " = " & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000 * (lanhto.lt_B1 / 1000 * (lanhto.lt_H1 / 1000) + lanhto.lt_b2 / 1000 * (lanhto.lt_H2 / 1000)) * lanhto.Count, 2))
                    newDoData.Add("")
                    newDoData.Add("")
                    tong += lanhtuong * (B1 * H1 + b2 * H2) * lanhto.Count
                    newdata1.Add(newDoData)
                Else
                    newDoData.Add("")
                    ' Ordinary rows print L*B1*H1 with no inner brackets, since there is no sum to
                    ' group.
                    newDoData.Add("LT-" & DT_chuan.IndexOf(lanhto) + 1 & ": " & If(lanhto.Count > 1, lanhto.Count & "*(", "") & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2) & "*" & Draws.ToStr(lanhto.lt_B1 / 1000, 2) & "*" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & If(lanhto.Count > 1, ")", "") & " = " & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000 * (lanhto.lt_B1 / 1000) * (lanhto.lt_H1 / 1000) * lanhto.Count, 2))
                    newDoData.Add("")
                    newDoData.Add("")
                    tong += lanhtuong * B1 * H1 * lanhto.Count
                    newdata1.Add(newDoData)
                End If

            Next

            newdata.Add(Draws.ToStr(tong, 2))
            allData.Add(newdata)
            allData.AddRange(newdata1)

            ' Section 3, reinforcement in kg: lt_thep times Count for every group, labelled LT
            ' followed by the number with no dash, whatever the type.
            newdata = New List(Of String)
            newdata.Add("3")
            newdata.Add("Sản xuất và lắp dựng cốt thép lanh tô, ô văng giằng tường")
            newdata.Add("kg")
            newdata1 = New List(Of List(Of String))
            tong = 0.0
            For Each lanhto As LanhTo_info In DT_chuan
                Dim newDoData = New List(Of String)
                newDoData.Add("")
                newDoData.Add("LT" & DT_chuan.IndexOf(lanhto) + 1 & ": " & If(lanhto.Count > 1, lanhto.Count & "*" & "(", "") & Draws.ToStr(lanhto.lt_thep, 2) & If(lanhto.Count > 1, ")", "") & " = " & Draws.ToStr(lanhto.lt_thep * lanhto.Count, 2))
                newDoData.Add("")
                newDoData.Add("")
                tong += lanhto.lt_thep * lanhto.Count
                newdata1.Add(newDoData)
            Next

            newdata.Add(Draws.ToStr(tong, 2))
            allData.Add(newdata)
            allData.AddRange(newdata1)

            ' Section 4, plastering in m2. Ordinary members use the same L*(B1+2*H1) as formwork,
            ' and type 3 counts b2 twice: L*(B1+2*b2+H1+H2+H1-H2).
            newdata = New List(Of String)
            newdata.Add("4")
            newdata.Add("Trát lanh tô, ô văng, giằng tường")
            newdata.Add("m2")
            newdata1 = New List(Of List(Of String))
            tong = 0.0
            For Each lanhto As LanhTo_info In DT_chuan
                Dim newDoData = New List(Of String)

                Dim lanhtuong As Double = Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2)
                Dim H1 As Double = Draws.ToStr(lanhto.lt_H1 / 1000, 2)
                Dim H2 As Double = Draws.ToStr(lanhto.lt_H2 / 1000, 2)

                Dim B1 As Double = Draws.ToStr(lanhto.lt_B1 / 1000, 2)
                Dim b2 As Double = Draws.ToStr(lanhto.lt_b2 / 1000, 2)

                '-----Lanh to thuong
                Dim Trat_LT As Double = lanhtuong * (B1 + 2 * H1)

                '-----Lanh to vang
                Dim Trat_LV As Double = lanhtuong * (B1 + 2 * b2 + H1 + H2 + H1 - H2)
                If Draws.ToStr(lanhto.lt_Loai_LT, 2) = 3 Then
                    newDoData.Add("")
                    newDoData.Add("LOV-" & DT_chuan.IndexOf(lanhto) + 1 & ": " & If(lanhto.Count > 1, lanhto.Count & "*(", "") & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2) & "*" & "(" & Draws.ToStr(lanhto.lt_B1 / 1000, 2) & "+" & Draws.ToStr(2, 2) & "*" & Draws.ToStr(lanhto.lt_b2 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_H2 / 1000, 2) & "+" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & "-" & Draws.ToStr(lanhto.lt_H2 / 1000, 2) & ")" & If(lanhto.Count > 1, ")", "") & " = " & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000 * (lanhto.lt_B1 / 1000 + 2 * (lanhto.lt_b2 / 1000) + lanhto.lt_H1 / 1000 + lanhto.lt_H2 / 1000 + lanhto.lt_H1 / 1000 - lanhto.lt_H2 / 1000) * lanhto.Count, 2))
                    newDoData.Add("")
                    newDoData.Add("")
                    tong += lanhtuong * (B1 + 2 * b2 + H1 + H2 + H1 - H2) * lanhto.Count
                    newdata1.Add(newDoData)
                Else
                    newDoData.Add("")
                    newDoData.Add("LT-" & DT_chuan.IndexOf(lanhto) + 1 & ": " & If(lanhto.Count > 1, lanhto.Count & "*(", "") & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000, 2) & "*" & "(" & Draws.ToStr(lanhto.lt_B1 / 1000, 2) & "+" & 2 & "*" & Draws.ToStr(lanhto.lt_H1 / 1000, 2) & ")" & If(lanhto.Count > 1, ")", "") & " = " & Draws.ToStr((lanhto.lt_Ltuong + 2 * lanhto.lt_NgamTuong) / 1000 * (lanhto.lt_B1 / 1000 + 2 * (lanhto.lt_H1 / 1000)) * lanhto.Count, 2))
                    newDoData.Add("")
                    newDoData.Add("")
                    tong += lanhtuong * (B1 + 2 * H1) * lanhto.Count
                    newdata1.Add(newDoData)
                End If
            Next

            newdata.Add(Draws.ToStr(tong, 2))
            allData.Add(newdata)
            allData.AddRange(newdata1)

            ' Commit keeps the appended labels; leaving the Using block without it would discard
            ' them. allData is local to this method.
            t.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Shows the table from Lay_Khoi_luong_lanhto in Data123 and switches to the last tab. A result
    ''' with only one row leaves the grid's previous rows in place, but the tab still switches.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim KL_Lanhto As List(Of List(Of String))
        KL_Lanhto = THONGKELANHTO_VALLAVAN.Lay_Khoi_luong_lanhto()
        If KL_Lanhto.Count > 1 Then
            Data123.Rows.Clear()
            For Each ketqua As List(Of String) In KL_Lanhto
                ' Each inner list becomes one grid row, its strings filling the cells in order.
                Data123.Rows.Add(ketqua.ToArray)
            Next
        End If
        TabControl1.SelectedIndex = TabControl1.TabCount - 1

    End Sub

    ''' <summary>
    ''' Copies the grid as tab-separated columns and LF-separated rows, which a spreadsheet paste
    ''' splits into cells. This runs only when Kiem_Tra_Ban_Quyen99 is True; otherwise a new
    ''' Active_main is shown modally through AutoCAD's ShowModalDialog.
    ''' </summary>
    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim Active = New Active_main
        Dim kt As Boolean = Active.Kiem_Tra_Ban_Quyen99

        If kt = True Then
            If Data123.Rows.Count = 0 Then Exit Sub
            Dim copyText As New List(Of String)
            For Each row As DataGridViewRow In Data123.Rows
                Dim rowData As New List(Of String)
                For Each cells As DataGridViewCell In row.Cells
                    ' Null cells become empty strings so every row keeps the same column
                    ' positions.
                    rowData.Add(If(cells.Value Is Nothing, "", cells.Value.ToString))
                Next
                copyText.Add(String.Join(vbTab, rowData))
            Next
            Clipboard.SetText(String.Join(vbLf, copyText))
            MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")

            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
        Else
            Dim frm_active As New Active_main()
            Application.ShowModalDialog(frm_active)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same Kiem_Tra_Ban_Quyen99 check as the copy button. When it passes,
    ''' Xuat_tl_excel_ltov runs and a thank-you line is written to the command line.
    ''' </summary>
    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim Active = New Active_main
        Dim kt As Boolean = Active.Kiem_Tra_Ban_Quyen99
        If kt = True Then
            Xuat_tl_excel_ltov()
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
        Else
            Dim frm_active As New Active_main()
            Application.ShowModalDialog(frm_active)
        End If

    End Sub

End Class
