' Backs a foundation form in two ways: it saves and reloads the form's 28 input text boxes as one
' tab-separated line in a .fmd file, and it builds a cost table from footing polylines picked in
' the active AutoCAD drawing. Saving and opening go through a file dialog when needed and keep the
' chosen path in SYS_File_Project_mong_doi, so later saves reuse it. The cost path runs in order:
' selection, sorting, grouping of equal footings, loading of norm and price data, then eight work
' sections whose quantities and amounts fill the Data123 grid and a total label. The copy and
' Excel buttons read only Data123, so they show results only after tong_hop_kl has filled it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.DuToan
Imports System.Diagnostics
Imports System.IO

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on each load: RestoreFormSetting on this form first, then the two molDraw_ORG calls, in
    ''' that order.
    ''' </summary>
    Private Sub Main_mong_doi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)

        molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        molDraw_ORG.Create_Dim_Style_Sub()


    End Sub

    Private Sub btn_Autocad_Click(sender As Object, e As EventArgs) Handles btn_Autocad.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub

    ''' <summary>
    ''' An empty SYS_File_Project_mong_doi means no file has been chosen yet, so the Save As path
    ''' runs. It sets the path and calls back here, and that second pass writes the file. Cancelling
    ''' the dialog ends both calls without writing.
    ''' </summary>
    Sub Save_mong_doi()
        If SYS_File_Project_mong_doi = "" Then
            Save_mong_doi_As()
        Else
            GhiFile_mong_doi(SYS_File_Project_mong_doi)
        End If
    End Sub
    Sub Save_mong_doi_As()
        Dim Save_mong_doi_Dialog As New SaveFileDialog
        With Save_mong_doi_Dialog
            .Filter = "File móng đôi (*.fmd)|*.fmd"
            .RestoreDirectory = True
            ' Only an OK result stores the name. On cancel the stored path keeps its old value and
            ' nothing is written.
            If .ShowDialog() = DialogResult.OK Then
                SYS_File_Project_mong_doi = .FileName
            Else
                Exit Sub
            End If
        End With
        ' The path is now set, so this call goes straight to GhiFile_mong_doi and the recursion
        ' ends after one write.
        Save_mong_doi()
    End Sub
    ''' <summary>
    ''' Writes one tab-separated line of 28 fields. The field order must match indices 0 to 27 read
    ''' back in DocFile_mong_doi. Inserting or moving a field here shifts every later value into the
    ''' wrong text box on load.
    ''' </summary>
    Private Function GhiFile_mong_doi(ByVal filename As String) As Boolean
        ' The second argument opens the file in overwrite mode, so each save replaces the file
        ' with one line. The reader keeps the last line, so the latest save is what gets loaded.
        Dim objstreamfile As StreamWriter = Nothing
        Try
            objstreamfile = New StreamWriter(filename, False)

            objstreamfile.WriteLine(txt_X1.Text + vbTab + txt_X2.Text + vbTab + txt_X3.Text + vbTab + txt_X4.Text + vbTab + txt_X5.Text + vbTab + _
                                   txt_Y1.Text + vbTab + txt_Y2.Text + vbTab + txt_Y3.Text + vbTab + txt_Hg.Text + vbTab + txt_Hcom.Text + vbTab + txt_Hcm.Text + vbTab + txt_Hdm.Text + vbTab + txt_btl.Text + vbTab + _
                                   txt_SL_Cx3.Text + vbTab + txt_SL_Cy3.Text + vbTab + txt_DK_Thep3.Text + vbTab + txt_DK_Thep4.Text + vbTab + txt_a4.Text + vbTab + _
                                   txt_SL_Cx5.Text + vbTab + txt_SL_Cy5.Text + vbTab + txt_DK_Thep5.Text + vbTab + txt_DK_Thep6.Text + vbTab + txt_a6.Text + vbTab + _
                                   txt_FaX1.Text + vbTab + txt_a_X1.Text + vbTab + txt_FaY2.Text + vbTab + txt_a_Y2.Text + vbTab + txt_sl_mong.Text)

        Catch ex As Exception
            ' Any exception while creating or writing the file gives False. The Finally block
            ' still closes the writer if it was created.
            Return False
        Finally
            ' The Nothing check covers the case where the StreamWriter constructor itself threw,
            ' so no writer exists to close.
            If objstreamfile IsNot Nothing Then objstreamfile.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Shows the open dialog and reads the chosen file. Cancelling leaves the current path and the
    ''' text boxes unchanged.
    ''' </summary>
    Sub Project_Open_Mong_doi()
        Dim file As New OpenFileDialog
        With file
            .FileName = ""
            .RestoreDirectory = True
            .Filter = "File móng đôi (*.fmd)|*.fmd"
            If .ShowDialog = DialogResult.OK Then
                ' The path is stored before reading, so a later Save writes to this file whether
                ' or not the read succeeds.
                SYS_File_Project_mong_doi = .FileName
            Else
                Exit Sub
            End If
        End With
        DocFile_mong_doi(SYS_File_Project_mong_doi)
    End Sub
    ''' <summary>
    ''' Copies each line of the file into the text boxes in the same field order GhiFile_mong_doi
    ''' writes. Fields beyond index 27 are ignored. An empty file changes nothing and returns True.
    ''' </summary>
    Private Function DocFile_mong_doi(ByVal filename As String) As Boolean
        ' The reader is created outside the Try, so an error opening the file is not caught by
        ' this method's Catch and reaches the caller.
        Dim fileReader As New StreamReader(filename)
        Try
            While Not fileReader.EndOfStream
                ' If a line has fewer than 28 fields, it is rejected before any text box of that
                ' line is changed, and the method shows a notice and returns False.
                Dim strArray() As String = fileReader.ReadLine.ToString.Split(vbTab)
                If strArray.Length < 28 Then Throw New FormatException()
                txt_X1.Text = strArray(0)
                txt_X2.Text = strArray(1)
                txt_X3.Text = strArray(2)
                txt_X4.Text = strArray(3)
                txt_X5.Text = strArray(4)
                txt_Y1.Text = strArray(5)
                txt_Y2.Text = strArray(6)
                txt_Y3.Text = strArray(7)
                txt_Hg.Text = strArray(8)
                txt_Hcom.Text = strArray(9)
                txt_Hcm.Text = strArray(10)
                txt_Hdm.Text = strArray(11)
                txt_btl.Text = strArray(12)
                txt_SL_Cx3.Text = strArray(13)
                txt_SL_Cy3.Text = strArray(14)
                txt_DK_Thep3.Text = strArray(15)
                txt_DK_Thep4.Text = strArray(16)
                txt_a4.Text = strArray(17)
                txt_SL_Cx5.Text = strArray(18)
                txt_SL_Cy5.Text = strArray(19)
                txt_DK_Thep5.Text = strArray(20)
                txt_DK_Thep6.Text = strArray(21)
                txt_a6.Text = strArray(22)
                txt_FaX1.Text = strArray(23)
                txt_a_X1.Text = strArray(24)
                txt_FaY2.Text = strArray(25)
                txt_a_Y2.Text = strArray(26)
                txt_sl_mong.Text = strArray(27)

            End While
        Catch ex As Exception
            ' Any exception in the loop ends here, including the FormatException for a short line.
            ' Boxes already filled from earlier good lines keep those values.
            MessageBox.Show("Không đọc được file móng đôi!", "Thông báo!")
            Return False

        Finally
            ' Closing in Finally releases the file on both the success and the failure path.
            fileReader.Close()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Marks the link as visited and passes the web address to Process.Start, which opens it with
    ''' the system's default handler.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=PLACEHOLDER_PLAYLIST")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        tong_hop_kl()
    End Sub

    ''' <summary>
    ''' Builds the cost table: a header row, then for each of eight work sections one six-cell
    ''' summary row followed by one four-cell detail row per footing group. Results go to Data123
    ''' and txt_tong_gia_tri_cong_trinh, and the last tab is selected at the end.
    ''' </summary>
    Public Sub tong_hop_kl()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        '==========================================CHỌN ĐỐI TƯỢNG=========================================='

        Dim pso As PromptSelectionResult = ed.GetSelection(New SelectionFilter({
                                                               New TypedValue(DxfCode.Start, "*POLYLINE"),
                                                               New TypedValue(DxfCode.XDataStart),
                                                               New TypedValue(1001, APP_XDATA_MONG_DON_MB)
                                                               }))
        ' The filter keeps polylines of any kind matched by the *POLYLINE wildcard that carry
        ' extended data registered under APP_XDATA_MONG_DON_MB. A cancelled or empty selection
        ' returns here and leaves the grid and total unchanged.
        If pso.Status <> PromptStatus.OK Then Return

        Dim listDataPhanMongDon As New List(Of List(Of String))

        '=========================================CHỌN ĐỐI TƯỢNG ĐỂ LÀM VIỆC======================================================='

        Dim db As Database = HostApplicationServices.WorkingDatabase
        ' All drawing objects are read inside this one transaction. The RecInfo and Mong_Don
        ' objects built from them are used before it is committed.
        Using tr As Transaction = db.TransactionManager.StartTransaction

            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            '============================================================================================================'

            Dim listCurve As New List(Of Curve)
            For Each sso As SelectedObject In pso.Value
                Dim cv As Curve = TryCast(tr.GetObject(sso.ObjectId, OpenMode.ForRead), Curve)
                ' The filter is checked again for each object. Anything that is not a Curve, has
                ' lost the extended data, or has no bounds is skipped, so the center computation
                ' below always has extents to work with.
                If cv Is Nothing OrElse cv.GetXDataForApplication(APP_XDATA_MONG_DON_MB) Is Nothing OrElse cv.Bounds Is Nothing Then Continue For
                listCurve.Add(cv)
            Next
            '===================================SẮP XẾP THÔNG TIN LOẠI MÓNG===========================================================


            Dim listRecInfo As List(Of RecInfo) = (From x In listCurve
                                                   Order By Math.Round(Coords.Center(x.Bounds).X, 1),
                                                             Math.Round(-Coords.Center(x.Bounds).Y, 1)
                                                   Select New RecInfo(x)).ToList

            '=========================================GROUP NHỮNG ĐỐI TƯỢNG GIỐNG NHAU======================================================='

            Dim listDataMong_Don As New List(Of RecInfo)
            ' The curves were sorted by bounds center X rounded to 0.1, then by negated Y, so
            ' footings run left to right and, within one rounded column, top to bottom. For
            ' centers (10.04, 5) and (10.01, 8), both X values round to 10.0, so the one at Y 8
            ' comes first.
            Dim listDataDonMB As New List(Of Mong_Don)
            ' Groups equal footings, with RecInfo.Equals deciding equality. The first RecInfo of
            ' each group is kept as its representative; later equal ones only raise its Count and
            ' add their curve to its CVS. Groups keep the order of their first member, and that
            ' order sets the numbering in the detail rows.
            For Each data As RecInfo In listRecInfo
                Dim item As RecInfo = listDataMong_Don.FirstOrDefault(Function(x) x.Equals(data))
                If item IsNot Nothing Then
                    item.Count += 1
                    item.CVS.Add(data.Curve)
                Else
                    listDataMong_Don.Add(data)
                    ' CVS is created only on the representative, so it collects every curve of its
                    ' group, starting with its own.
                    data.CVS = New DBObjectCollection
                    data.CVS.Add(data.Curve)
                End If
            Next

            For Each data As RecInfo In listDataMong_Don
                ' Each group becomes one Mong_Don, and the detail rows and section totals below
                ' are built from these objects only.
                listDataDonMB.Add(data.ToMong_Don)
            Next


            '..................................Tiêu đề bảng .......... 

            Dim listThuyetminh As New List(Of String)
            ' These six header cells set the column layout that every section summary row follows:
            ' code, description, unit, quantity, unit price and amount.
            listThuyetminh.Add("Mã hiệu")
            listThuyetminh.Add("Nội dung công việc")
            listThuyetminh.Add("Đơn vị")
            listThuyetminh.Add("Khối lượng")
            listThuyetminh.Add("Đơn giá")
            listThuyetminh.Add("Thành tiền")

            listDataPhanMongDon.Add(listThuyetminh)

            ' The price table, norm set and quantity template are loaded again on every run into
            ' DGT, DMS and DKL. DKL is built from DMS, so DMS must be loaded first.
            DGT = TaiFileDinhMuc.TaiFileGiaThang()
            DMS = TaiFileDinhMuc.TaiFile(Nothing)
            DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

            ' Cost percentages come from saved settings, with defaults of 10.9, 12.0 and 8.0.
            ' Calling GetType on the Type object gives the namespace of the reflection type
            ' itself, not DinhMuc's namespace. Any code that writes cpGT, cpLN or cpVAT must use
            ' the same expression to reach these values.
            Dim cpGT As String = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")

            ' Setting text that cannot be read becomes 0 through the second argument of
            ' TaiFileDinhMuc.CDouble, before the values reach TinhDonGia.Calculate.
            TinhDonGia.Calculate(DKL, DMS, DGT,
                                 TaiFileDinhMuc.CDouble(cpGT, 0),
                                 TaiFileDinhMuc.CDouble(cpLN, 0),
                                 TaiFileDinhMuc.CDouble(cpVAT, 0))

            ' Four parallel lists are taken from DKL in its own order. The sections below read
            ' indices 0 to 7, so DKL must hold at least eight entries in section order, or an
            ' index error follows.
            Dim listDonGia As List(Of Double) = (From x In DKL
                                                 Select x.DonGia).ToList

            Dim listMaHieu As List(Of String) = (From x In DKL
                                                 Select x.MaHieu).ToList

            Dim listTenCV As List(Of String) = (From x In DKL
                                                Select x.TenCongViec).ToList

            Dim listDonVi As List(Of String) = (From x In DKL
                                                Select x.DonVi).ToList


            Dim listdata As New List(Of List(Of String))

            '=========================================1. ĐÀO ĐẤT BẰNG MÁY + TÍNH TỔNG TIỀN======================================================='

            Dim tongDTC As Double = 0

            '.......... thêm dữ liệu vào đào đất bằng máy.......... 
            listThuyetminh = New List(Of String)
            ' Each section starts its summary row with the code, description and unit of the DKL
            ' entry at that section's index.
            listThuyetminh.Add(listMaHieu(0))
            listThuyetminh.Add(listTenCV(0))
            listThuyetminh.Add(listDonVi(0))

            '.......... 
            listdata = New List(Of List(Of String))
            ' The running total is reset for each section, so each summary row holds only its own
            ' quantity.
            tongDTC = 0

            '.......... thêm diễn giải vào đào đất bằng máy.......... 

            For Each item In listDataDonMB
                Dim ts As New List(Of String)
                ts.Add("")
                ' The detail text joins the group name, its 1-based position, the formula text and
                ' the value. & binds looser than +, so IndexOf(item) + 1 is computed first; for
                ' example, a group named M at index 0 gives "M1: formula = value".
                ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.dao_dat_may_mds & " = " & Draws.ToStr(CDbl(item.dao_dat_may_md), 2))
                ts.Add("")
                ts.Add("")
                ' The total adds the value from CDbl, not the formatted text shown in the detail
                ' row.
                tongDTC += CDbl(item.dao_dat_may_md)
                listdata.Add(ts)
            Next

            With listThuyetminh
                ' The last three cells complete the six-cell row: total quantity, unit price, and
                ' amount equal to price times total. The "#,###" format rounds to a whole number
                ' and renders zero as an empty string; for example, 1234567.6 becomes 1,234,568
                ' with a comma separator.
                .Add(Draws.ToStr(tongDTC, 2))
                .Add(listDonGia(0).ToString("#,###"))
                .Add((listDonGia(0) * tongDTC).ToString("#,###"))
            End With

            With listDataPhanMongDon
                .Add(listThuyetminh)
                ' The summary row is added before its detail rows, so each section appears as one
                ' six-cell row followed by its four-cell rows.
                .AddRange(listdata)


                '=========================================2. ĐÀO ĐẤT THỦ CÔNG + TÍNH TỔNG TIỀN======================================================='


                '.......... Đào đất thủ công.......... 
                listThuyetminh = New List(Of String)
                ' Sections two to eight repeat the same steps, each reading its own Mong_Don value
                ' and formula pair and the DKL entry at the next index.
                listThuyetminh.Add(listMaHieu(1))
                listThuyetminh.Add(listTenCV(1))
                listThuyetminh.Add(listDonVi(1))

                '.......... 
                listdata = New List(Of List(Of String))
                tongDTC = 0

                '.......... thêm diễn giải.......... 

                For Each item In listDataDonMB
                    Dim ts As New List(Of String)
                    ts.Add("")
                    ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.dao_dat_thucong_mds & " = " & Draws.ToStr(CDbl(item.dao_dat_thucong_md), 2))
                    ts.Add("")
                    ts.Add("")
                    tongDTC += CDbl(item.dao_dat_thucong_md)
                    listdata.Add(ts)
                Next

                With listThuyetminh
                    .Add(Draws.ToStr(tongDTC, 2))
                    .Add(listDonGia(1).ToString("#,###"))
                    .Add((listDonGia(1) * tongDTC).ToString("#,###"))
                End With

                .Add(listThuyetminh)
                .AddRange(listdata)

                '=========================================3. ĐẮP ĐẤT=======================================================

                '.......... Đắp đất.......... 
                listThuyetminh = New List(Of String)
                listThuyetminh.Add(listMaHieu(2))
                listThuyetminh.Add(listTenCV(2))
                listThuyetminh.Add(listDonVi(2))

                '.......... 
                listdata = New List(Of List(Of String))
                tongDTC = 0

                '.......... thêm diễn giải.......... 

                For Each item In listDataDonMB
                    Dim ts As New List(Of String)
                    ts.Add("")
                    ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.dap_dat_mds & " = " & Draws.ToStr(CDbl(item.dap_dat_md), 2))
                    ts.Add("")
                    ts.Add("")
                    tongDTC += CDbl(item.dap_dat_md)
                    listdata.Add(ts)
                Next

                With listThuyetminh
                    .Add(Draws.ToStr(tongDTC, 2))
                    .Add(listDonGia(2).ToString("#,###"))
                    .Add((listDonGia(2) * tongDTC).ToString("#,###"))
                End With

                .Add(listThuyetminh)
                .AddRange(listdata)


                '=========================================4. LÓT MÓNG=======================================================

                '.......... VK lót móng.......... 
                listThuyetminh = New List(Of String)
                listThuyetminh.Add(listMaHieu(3))
                listThuyetminh.Add(listTenCV(3))
                listThuyetminh.Add(listDonVi(3))

                '.......... 
                listdata = New List(Of List(Of String))
                tongDTC = 0

                '.......... thêm diễn giải.......... 

                For Each item In listDataDonMB
                    Dim ts As New List(Of String)
                    ts.Add("")
                    ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.VK_lot_mds & " = " & Draws.ToStr(CDbl(item.VK_lot_md), 2))
                    ts.Add("")
                    ts.Add("")
                    tongDTC += CDbl(item.VK_lot_md)
                    listdata.Add(ts)
                Next

                With listThuyetminh
                    .Add(Draws.ToStr(tongDTC, 2))
                    .Add(listDonGia(3).ToString("#,###"))
                    .Add((listDonGia(3) * tongDTC).ToString("#,###"))
                End With

                .Add(listThuyetminh)
                .AddRange(listdata)

                ' ====================================================================================
                '.......... BT lót móng.......... 
                listThuyetminh = New List(Of String)
                listThuyetminh.Add(listMaHieu(4))
                listThuyetminh.Add(listTenCV(4))
                listThuyetminh.Add(listDonVi(4))

                '.......... 
                listdata = New List(Of List(Of String))
                tongDTC = 0

                '.......... thêm diễn giải.......... 

                For Each item In listDataDonMB
                    Dim ts As New List(Of String)
                    ts.Add("")
                    ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.BT_lot_mds & " = " & Draws.ToStr(CDbl(item.BT_lot_md), 2))
                    ts.Add("")
                    ts.Add("")
                    tongDTC += CDbl(item.BT_lot_md)
                    listdata.Add(ts)
                Next

                With listThuyetminh
                    .Add(Draws.ToStr(tongDTC, 2))
                    .Add(listDonGia(4).ToString("#,###"))
                    .Add((listDonGia(4) * tongDTC).ToString("#,###"))
                End With

                .Add(listThuyetminh)
                .AddRange(listdata)

                '===================================================================================================
                '.......... VK móng.......... 
                listThuyetminh = New List(Of String)
                listThuyetminh.Add(listMaHieu(5))
                listThuyetminh.Add(listTenCV(5))
                listThuyetminh.Add(listDonVi(5))

                '.......... 
                listdata = New List(Of List(Of String))
                tongDTC = 0

                '.......... thêm diễn giải.......... 

                For Each item In listDataDonMB
                    Dim ts As New List(Of String)
                    ts.Add("")
                    ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.VK_mds & " = " & Draws.ToStr(CDbl(item.VK_md), 2))
                    ts.Add("")
                    ts.Add("")
                    tongDTC += CDbl(item.VK_md)
                    listdata.Add(ts)
                Next

                With listThuyetminh
                    .Add(Draws.ToStr(tongDTC, 2))
                    .Add(listDonGia(5).ToString("#,###"))
                    .Add((listDonGia(5) * tongDTC).ToString("#,###"))
                End With

                .Add(listThuyetminh)
                .AddRange(listdata)

                ' ====================================================================================
                ' Thép móng
                listThuyetminh = New List(Of String)
                ' Index 6 here must match this section's position in DKL. Reordering sections
                ' means changing the code, description, unit and price lookups together.
                listThuyetminh.Add(listMaHieu(6))
                listThuyetminh.Add(listTenCV(6))
                listThuyetminh.Add(listDonVi(6))

                '.......... 
                listdata = New List(Of List(Of String))
                tongDTC = 0

                '.......... thêm diễn giải.......... 

                For Each item In listDataDonMB
                    Dim ts As New List(Of String)
                    ts.Add("")
                    ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.thep_mds & " = " & Draws.ToStr(CDbl(item.thep_md), 2))
                    ts.Add("")
                    ts.Add("")
                    tongDTC += CDbl(item.thep_md)
                    listdata.Add(ts)
                Next

                With listThuyetminh
                    .Add(Draws.ToStr(tongDTC, 2))
                    .Add(listDonGia(6).ToString("#,###"))
                    .Add((listDonGia(6) * tongDTC).ToString("#,###"))
                End With

                .Add(listThuyetminh)
                .AddRange(listdata)

                ' ====================================================================================
                '.......... BT móng.......... 
                listThuyetminh = New List(Of String)
                ' The last section uses index 7, the highest DKL entry this method reads.
                listThuyetminh.Add(listMaHieu(7))
                listThuyetminh.Add(listTenCV(7))
                listThuyetminh.Add(listDonVi(7))

                '.......... 
                listdata = New List(Of List(Of String))
                tongDTC = 0

                '.......... thêm diễn giải.......... 

                For Each item In listDataDonMB
                    Dim ts As New List(Of String)
                    ts.Add("")
                    ts.Add(item.Ten_md & listDataDonMB.IndexOf(item) + 1 & ": " & item.BT_mds & " = " & Draws.ToStr(CDbl(item.BT_md), 2))
                    ts.Add("")
                    ts.Add("")
                    tongDTC += CDbl(item.BT_md)
                    listdata.Add(ts)
                Next

                With listThuyetminh
                    .Add(Draws.ToStr(tongDTC, 2))
                    .Add(listDonGia(7).ToString("#,###"))
                    .Add((listDonGia(7) * tongDTC).ToString("#,###"))
                End With

                .Add(listThuyetminh)
                .AddRange(listdata)
            End With


            '=========================================TỔNG HỢP KHỐI LƯỢNG VÀ TÍNH TỔNG TIỀN======================================================='


            Dim ST_MONG As Double = 0
            ' Skip(1) drops the table header, and the count check drops the four-cell detail rows,
            ' so only the eight summary rows are summed.
            For Each list_tong_khoi_luong_mong As List(Of String) In listDataPhanMongDon.Skip(1)
                If list_tong_khoi_luong_mong.Count < 6 Then Continue For
                ' An empty amount comes from formatting zero with "#,###". It is skipped because
                ' CDbl cannot parse empty text.
                If list_tong_khoi_luong_mong(5) = "" Then
                Else
                    ' CDbl reads the grouped text back with the current culture, so the total adds
                    ' the rounded amounts; for example, 1,234,568 parses to 1234568.
                    ST_MONG += CDbl(list_tong_khoi_luong_mong(5))
                End If
            Next
            ' The grand total uses the same format, so a zero total shows no digits before the
            ' currency text.
            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & ST_MONG.ToString("#,###") & " VNĐ"


            ' Commit ends the transaction after every value has been taken from the drawing
            ' objects.
            tr.Commit()
        End Using

        '====================================== ĐỔ DATA NẾU SỐ PHẦN KHỐI LƯỢNG TRONG PHẦN MÓNG LỚN HƠN 1 ===================='

        If listDataPhanMongDon.Count > 1 Then

            ' The grid is cleared before refilling, so repeated runs do not add to old results.
            ' Rows with four values fill only the first four columns.
            Data123.Rows.Clear()

            For Each list_tong_khoi_luong_mong As List(Of String) In listDataPhanMongDon
                Data123.Rows.Add(list_tong_khoi_luong_mong.ToArray)
            Next

        End If


        ' Reached only after a selection was made, since a cancelled selection returned earlier.
        TabControl1.SelectedIndex = TabControl1.TabCount - 1

    End Sub


    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        ' Export works on whatever Data123 currently holds. If tong_hop_kl has not run, that is
        ' the grid's initial content.
        Call mdl_dung_chung_du_toan.Xuat_tl_excel_ok(Data123)
    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        ' An empty grid exits without touching the clipboard.
        If Data123.Rows.Count = 0 Then Exit Sub

        Dim listRows As New List(Of String)
        For Each row As DataGridViewRow In Data123.Rows
            Dim listCol As New List(Of String)
            For Each col As DataGridViewCell In row.Cells
                ' Empty cells, such as the blank columns of detail rows, become empty strings, so
                ' every row keeps its column positions.
                listCol.Add(If(col.Value Is Nothing, "", col.Value.ToString))
            Next
            listRows.Add(String.Join(vbTab, listCol))
        Next
        ' Tabs between cells and line feeds between rows form tab-separated text, which a
        ' spreadsheet splits back into cells on paste.
        Clipboard.SetText(String.Join(vbLf, listRows))
        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Hands control directly to Lay_14Diem_DaiXY; no values from this handler are passed in.
        Lay_14Diem_DaiXY()
    End Sub

End Class
