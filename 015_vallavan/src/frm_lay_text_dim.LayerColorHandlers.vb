Imports System.Drawing.Text
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime

Partial Public Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    'Add 10 layer to combobox
    Sub Add_ten_layer_cob()

        ' This fills every picker from the active drawing. It needs an open document, because
        ' MdiActiveDocument is Nothing when no drawing is open.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Danh sách chứa thông tin layer
        Dim listLayer As New List(Of Layer)
        Dim listTextstyle As New List(Of String)
        Dim listDimstyle As New List(Of String)

        ' All three symbol tables are read in this one transaction into lists. The combo boxes are
        ' filled only after the Using block, from those lists.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' ----------------------------------------------------------
            'Mở LayerTable cho việc Read
            Dim acLyrTbl As LayerTable = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)

            'Mở Layer record cho việc Read
            For Each acObjID As ObjectId In acLyrTbl
                ' The name and colour are copied into a Layer while the record is open. ColorValue
                ' gives an RGB System.Drawing.Color, so index and true colours both arrive as
                ' plain RGB.
                Dim acLyrTblRec As LayerTableRecord = acTrans.GetObject(acObjID, OpenMode.ForRead)
                If acLyrTblRec IsNot Nothing Then
                    ' Thêm thông tin layer vào danh sách
                    listLayer.Add(New Layer(acLyrTblRec.Name, acLyrTblRec.Color.ColorValue))
                End If
            Next acObjID
            ' ----------------------------------------------------------

            ' -------------------cob_Text-----------------Mở danh sách TextStyle để đọc--------------------------

            Dim acTextTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acTextRec As TextStyleTableRecord

            ' Duyệt qua từng TextStyle trong bảng TextStyle
            For Each acObjIDTextStyle As ObjectId In acTextTbl
                acTextRec = acTrans.GetObject(acObjIDTextStyle, OpenMode.ForRead)

                ' Thêm thông tin vào danh sách
                listTextstyle.Add(acTextRec.Name)
            Next acObjIDTextStyle
            ' ------------------------------------------------------------Mở danh sách DimStyle để đọc--------------------------
            Dim acDimTbl As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
            Dim acDimRec As DimStyleTableRecord

            ' Iterate through each DimStyle in the dimstyle table
            For Each acObjIDDimStyle As ObjectId In acDimTbl
                ' TryCast with the Nothing check skips any entry that is not a DimStyleTableRecord
                ' instead of throwing.
                acDimRec = TryCast(acTrans.GetObject(acObjIDDimStyle, OpenMode.ForRead), DimStyleTableRecord)

                ' Check if the DimStyle was found
                If Not acDimRec Is Nothing Then
                    ' Add information to the list
                    listDimstyle.Add(acDimRec.Name)
                End If
            Next acObjIDDimStyle
            ' Commit ends a transaction that opened nothing for write, so the drawing is not
            ' changed. Disposing without Commit would abort it instead.
            acTrans.Commit()
        End Using


        ' The pickers are cleared first, so calling this method again rebuilds them instead of
        ' appending duplicate names.
        cob_lay1.Items.Clear()
        cob_lay2.Items.Clear()
        cob_lay3.Items.Clear()
        cob_lay4.Items.Clear()
        cob_lay5.Items.Clear()
        cob_lay6.Items.Clear()
        cob_lay7.Items.Clear()
        cob_lay8.Items.Clear()
        cob_lay9.Items.Clear()
        cob_lay10.Items.Clear()


        cbx1.Items.Clear()
        cbx2.Items.Clear()
        cbx3.Items.Clear()
        cbx4.Items.Clear()
        cbx5.Items.Clear()
        cbx6.Items.Clear()
        cbx7.Items.Clear()
        cbx8.Items.Clear()
        cbx9.Items.Clear()
        cbx10.Items.Clear()

        ' Every layer picker gets the same names in table order. Index i therefore means the same
        ' layer in all twenty boxes and in listLayer.
        For Each Lay As Layer In listLayer
            cob_lay1.Items.Add(Lay.Name)
            cob_lay2.Items.Add(Lay.Name)
            cob_lay3.Items.Add(Lay.Name)
            cob_lay4.Items.Add(Lay.Name)
            cob_lay5.Items.Add(Lay.Name)
            cob_lay6.Items.Add(Lay.Name)
            cob_lay7.Items.Add(Lay.Name)
            cob_lay8.Items.Add(Lay.Name)
            cob_lay9.Items.Add(Lay.Name)
            cob_lay10.Items.Add(Lay.Name)

            cbx1.Items.Add(Lay.Name)
            cbx2.Items.Add(Lay.Name)
            cbx3.Items.Add(Lay.Name)
            cbx4.Items.Add(Lay.Name)
            cbx5.Items.Add(Lay.Name)
            cbx6.Items.Add(Lay.Name)
            cbx7.Items.Add(Lay.Name)
            cbx8.Items.Add(Lay.Name)
            cbx9.Items.Add(Lay.Name)
            cbx10.Items.Add(Lay.Name)


        Next

        ' SelectedIndex = 0 needs at least one item. A drawing's layer table always holds layer
        ' "0", so the layer pickers are never empty here.
        cob_lay1.SelectedIndex = 0
        cob_lay2.SelectedIndex = 0
        cob_lay3.SelectedIndex = 0
        cob_lay4.SelectedIndex = 0
        cob_lay5.SelectedIndex = 0
        cob_lay6.SelectedIndex = 0
        cob_lay7.SelectedIndex = 0
        cob_lay8.SelectedIndex = 0
        cob_lay9.SelectedIndex = 0
        cob_lay10.SelectedIndex = 0

        ' cbx1_SelectedIndexChanged is attached by Handles, so this first selection runs it. It
        ' reopens the layer table and colours btnColor1 with the first layer's colour.
        cbx1.SelectedIndex = 0
        cbx2.SelectedIndex = 0
        cbx3.SelectedIndex = 0
        cbx4.SelectedIndex = 0
        cbx5.SelectedIndex = 0
        cbx6.SelectedIndex = 0
        cbx7.SelectedIndex = 0
        cbx8.SelectedIndex = 0
        cbx9.SelectedIndex = 0
        cbx10.SelectedIndex = 0

        ' Index 0 is selected in every layer picker, so each swatch starts with the first layer's
        ' colour, matching that selection.
        Button1.BackColor = listLayer(0).Color
        Button2.BackColor = listLayer(0).Color
        Button3.BackColor = listLayer(0).Color
        Button4.BackColor = listLayer(0).Color
        Button5.BackColor = listLayer(0).Color
        Button6.BackColor = listLayer(0).Color
        Button7.BackColor = listLayer(0).Color
        Button8.BackColor = listLayer(0).Color
        Button9.BackColor = listLayer(0).Color
        Button10.BackColor = listLayer(0).Color

        ' Button1 already holds listLayer(0).Color, so every cbx box gets the same first-layer
        ' background. Later selections change only the btnColor swatches, never this background.
        cbx1.BackColor = Button1.BackColor
        cbx2.BackColor = Button1.BackColor
        cbx3.BackColor = Button1.BackColor
        cbx4.BackColor = Button1.BackColor
        cbx5.BackColor = Button1.BackColor
        cbx6.BackColor = Button1.BackColor
        cbx7.BackColor = Button1.BackColor
        cbx8.BackColor = Button1.BackColor
        cbx9.BackColor = Button1.BackColor
        cbx10.BackColor = Button1.BackColor

        ' -----------------------danh sách TextStyle------------------------------------
        cbxTextStyle0.Items.Clear()
        cbxTextStyle1.Items.Clear()

        cbxTextStyle0Font.Items.Clear()
        cbxTextStyleOfDim.Items.Clear()
        For Each Textstyle As String In listTextstyle

            cbxTextStyle0.Items.Add(Textstyle)
            cbxTextStyle1.Items.Add(Textstyle)
            cbxTextStyle0Font.Items.Add(Textstyle)
            cbxTextStyleOfDim.Items.Add(Textstyle)

        Next
        ' The same text style names fill four pickers, including cbxTextStyle0Font. Selecting
        ' index 0 needs at least one style, and the text style table always holds Standard.
        cbxTextStyle0.SelectedIndex = 0
        cbxTextStyle1.SelectedIndex = 0
        cbxTextStyle0Font.SelectedIndex = 0
        cbxTextStyleOfDim.SelectedIndex = 0
        ' -----------------------danh sách Dimstyle------------------------------------
        cbxDimStyle0.Items.Clear()
        cbxDimStyle1.Items.Clear()
        cbxDimStyle_Mod.Items.Clear()
        For Each Dimstyle As String In listDimstyle

            cbxDimStyle0.Items.Add(Dimstyle)
            cbxDimStyle1.Items.Add(Dimstyle)
            cbxDimStyle_Mod.Items.Add(Dimstyle)

        Next

        ' Selecting index 0 needs at least one dimension style; an empty list would throw
        ' ArgumentOutOfRangeException here.
        cbxDimStyle0.SelectedIndex = 0
        cbxDimStyle1.SelectedIndex = 0
        cbxDimStyle_Mod.SelectedIndex = 0

        ' Tạo một InstalledFontCollection để truy cập vào danh sách fonts
        Dim installedFonts As New InstalledFontCollection()


        ' Duyệt qua các fonts được cài đặt và thêm vào combo box

        cbxFont.Items.Clear()
        ' Installed font family names go in first and .shx file names after, so TrueType entries
        ' come before shape fonts. The two kinds are told apart only by the .shx suffix, and no
        ' item is selected here.
        For Each fontFamily As FontFamily In installedFonts.Families
            cbxFont.Items.Add(fontFamily.Name)
        Next

        'combobox fonts trong thư mục:
        Dim acInstallPath As String
        'Lấy đường dẫn thư mục cài đặt Autocad
        acInstallPath = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.Path
        ' AcadApplication.Path is the install folder, and shape fonts are looked for only in its
        ' Fonts subfolder. Directory.GetFiles throws DirectoryNotFoundException if that folder
        ' does not exist.
        Dim fontsDirectory As String = acInstallPath & "\Fonts"
        Dim fontFiles() As String = Directory.GetFiles(fontsDirectory)
        For Each fontFile As String In fontFiles
            ' Only an exact ".shx" or ".SHX" extension matches, so a mixed-case one such as ".Shx"
            ' is not listed.
            If Path.GetExtension(fontFile) = ".shx" OrElse Path.GetExtension(fontFile) = ".SHX" Then
                cbxFont.Items.Add(Path.GetFileName(fontFile))
            End If
        Next

        GetFontName()

    End Sub

    'Select layer
    Sub Select_ten_layer_cob(ByVal cob_lay As ComboBox, ByRef lbl_thong_norlazo As String)
        ' This turns the picked layer name into a role label returned through lbl_thong_norlazo. Each
        ' Case calls a layer-name function, and cases are tested in order with the first equal
        ' name winning. If two functions return the same name, the later role never shows. Any
        ' other text, including an empty box, gets the unknown label.
        Dim TEXT_sel As String = cob_lay.Text
        Select Case TEXT_sel
            Case (LA_BT())
                lbl_thong_norlazo = "- Layer nét norlazo bê tông:"
            Case (LA_DIM())
                lbl_thong_norlazo = "- Layer Dim:"
            Case (LA_DUT())
                lbl_thong_norlazo = "- Layer nét đứt:"
            Case (LA_KHAC())
                lbl_thong_norlazo = "- Layer nét khác:"
            Case (LA_MC())
                lbl_thong_norlazo = "- Layer nét cắt:"
            Case (LA_TC())
                lbl_thong_norlazo = "- Layer nét thép chính:"
            Case (LA_TD())
                lbl_thong_norlazo = "- Layer nét thép đai:"
            Case (LA_TEXT())
                lbl_thong_norlazo = "- Layer text:"
            Case (LA_TEXT_MC())
                lbl_thong_norlazo = "- Layer text mặt cắt:"
            Case (LA_TRUC())
                lbl_thong_norlazo = "- Layer tim trục:"
            Case Else
                lbl_thong_norlazo = "- Layer Chưa biết"
        End Select
    End Sub

    ''' <summary>
    ''' This does the same colour lookup as ChangeButtonColor and the same role lookup as
    ''' Select_ten_layer_cob. If a role is added, both Select blocks must change together.
    ''' </summary>
    Sub ChangeButtonColor1(layerName As String, ByRef changedButton As Button, ByVal cob_lay As ComboBox, ByRef lbl_thong_norlazo As String)
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Mở Layer Table để tìm layer theo tên
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
            ' Lặp qua các Layer trong Layer Table
            For Each acObjID As ObjectId In acLyrTbl
                Dim acLyrTblRec As LayerTableRecord = acTrans.GetObject(acObjID, OpenMode.ForRead)
                ' The first matching record wins. If there is no match, the button colour is left
                ' as it was.
                If acLyrTblRec.Name = layerName Then
                    changedButton.BackColor = acLyrTblRec.Color.ColorValue
                    Exit For
                End If
            Next acObjID
            acTrans.Commit()
        End Using


        Dim TEXT_sel As String = cob_lay.Text
        Select Case TEXT_sel
            Case (LA_BT())
                lbl_thong_norlazo = "- Layer nét norlazo bê tông:"
            Case (LA_DIM())
                lbl_thong_norlazo = "- Layer Dim:"
            Case (LA_DUT())
                lbl_thong_norlazo = "- Layer nét đứt:"
            Case (LA_KHAC())
                lbl_thong_norlazo = "- Layer nét khác:"
            Case (LA_MC())
                lbl_thong_norlazo = "- Layer nét cắt:"
            Case (LA_TC())
                lbl_thong_norlazo = "- Layer nét thép chính:"
            Case (LA_TD())
                lbl_thong_norlazo = "- Layer nét thép đai:"
            Case (LA_TEXT())
                lbl_thong_norlazo = "- Layer text:"
            Case (LA_TEXT_MC())
                lbl_thong_norlazo = "- Layer text mặt cắt:"
            Case (LA_TRUC())
                lbl_thong_norlazo = "- Layer tim trục:"
            Case Else
                lbl_thong_norlazo = "- Layer Chưa biết"
        End Select


    End Sub

    Sub ChangeButtonColor(layerName As String, ByRef changedButton As Button)
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Mở Layer Table để tìm layer theo tên
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
            ' Lặp qua các Layer trong Layer Table
            For Each acObjID As ObjectId In acLyrTbl
                Dim acLyrTblRec As LayerTableRecord = acTrans.GetObject(acObjID, OpenMode.ForRead)
                ' The first record with an equal name sets the colour and the loop stops. If no
                ' layer matches, the button keeps its previous colour.
                If acLyrTblRec.Name = layerName Then
                    changedButton.BackColor = acLyrTblRec.Color.ColorValue
                    Exit For
                End If
            Next acObjID
            acTrans.Commit()
        End Using
    End Sub

    Private Sub btnColor1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor1.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        ' The button holds only an RGB value, so the dialog is seeded with an index colour
        ' computed from it by GetACIfromRGB. The dialog opens on that index colour, not on the
        ' exact RGB.
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor1.BackColor))
        ' ColorValue keeps only the RGB of the choice, so whether the user picked an index or a
        ' true colour is not kept on the button. Cancel leaves the colour unchanged.
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor1.BackColor = colorDialog.Color.ColorValue
        End If

    End Sub

    ''' <summary>
    ''' This works like btnColor1_Click for swatch 2. The ten colour handlers differ only in the
    ''' button they read and write.
    ''' </summary>
    Private Sub btnColor2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor2.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor2.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor2.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor3.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor3.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor3.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor4.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor4.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor4.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor5.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor5.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor5.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor6.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor6.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor6.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor7.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor7.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor7.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor8.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor8.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor8.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor9.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor9.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor9.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub

    Private Sub btnColor10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor10.Click
        ' Hiển thị hộp thoại chọn màu
        Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog()
        colorDialog.IncludeByBlockByLayer = False ' Ẩn các lựa chọn "By Block" and "By Layer"
        colorDialog.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(btnColor10.BackColor))
        Dim ketQua As DialogResult = colorDialog.ShowDialog()

        ' Kiểm tra kết quả
        If ketQua = DialogResult.OK Then
            ' Lấy màu đã chọn từ hộp thoại và thay đổi nền của button
            btnColor10.BackColor = colorDialog.Color.ColorValue
        End If
    End Sub


    ''' <summary>
    ''' This recolours btnColor1 with the layer just picked in cbx1. It also runs when
    ''' Add_ten_layer_cob sets the first selection.
    ''' </summary>
    Private Sub cbx1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx1.SelectedIndexChanged
        ChangeButtonColor(cbx1.Text, btnColor1)
    End Sub

    ''' <summary>
    ''' This works like cbx1_SelectedIndexChanged for cbx2 and btnColor2. The cbx handlers differ
    ''' only in the box and swatch they pair.
    ''' </summary>
    Private Sub cbx2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx2.SelectedIndexChanged
        ChangeButtonColor(cbx2.Text, btnColor2)
    End Sub

    Private Sub cbx3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx3.SelectedIndexChanged
        ChangeButtonColor(cbx3.Text, btnColor3)
    End Sub

    Private Sub cbx4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx4.SelectedIndexChanged
        ChangeButtonColor(cbx4.Text, btnColor4)
    End Sub

    Private Sub cbx5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx5.SelectedIndexChanged
        ChangeButtonColor(cbx5.Text, btnColor5)
    End Sub

    Private Sub cbx6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx6.SelectedIndexChanged
        ChangeButtonColor(cbx6.Text, btnColor6)
    End Sub

    Private Sub cbx7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx7.SelectedIndexChanged
        ChangeButtonColor(cbx7.Text, btnColor7)
    End Sub

    Private Sub cbx8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx8.SelectedIndexChanged
        ChangeButtonColor(cbx8.Text, btnColor8)
    End Sub

    Private Sub cbx9_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx9.SelectedIndexChanged
        ChangeButtonColor(cbx9.Text, btnColor9)
    End Sub

    Private Sub cbx10_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx10.SelectedIndexChanged
        ChangeButtonColor(cbx10.Text, btnColor10)
    End Sub

End Class
