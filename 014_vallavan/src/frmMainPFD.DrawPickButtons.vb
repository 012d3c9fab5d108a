' Handles the pile-cap form's buttons. One button draws the cap and tags the drawing with its
' dimensions; the others let the user pick points in AutoCAD and turn them into sizes and offsets
' in the text boxes, the pile grid and the column table. Each pick handler hides the form, clears
' the shared SYS_GET_OUT2 flag, reads points with Get_Point2 and jumps to KetThuc when the flag is
' set, so the form reappears whether or not the picks finish. Offsets are measured from the cap's
' centre, so Lx and Ly must hold numbers before offsets are picked. Edits to the pile grid or the
' column table end with Get_Data.
Imports System.Windows.Forms
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports System.Collections

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the cap only when Kiem_Tra_Ban_Quyen99 returns True. It then saves the cap count,
    ''' draws the cap at a picked point and saves a temp file. Next it writes the dimensions twice:
    ''' as a caret-joined string through Add_Line_Xdata_MONGCOC, and as xdata on a short polyline.
    ''' Finally it closes the form and applies the layer colours.
    ''' </summary>
    Private Sub btnVe_Click(sender As System.Object, e As System.EventArgs) Handles btnVe.Click

        'Kiểm tra bản quyền
        Dim Active_main = New Active_main
        Dim Kiem_Tra_Ban_Quyen = Active_main.Kiem_Tra_Ban_Quyen99()
        If Kiem_Tra_Ban_Quyen Then
            'Save setting
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "soluongdai", So_Luong_Dai.Text)
            'ẩn form đi
            Me.Hide()
            'Lấy tọa độ
            Dim PT As Point3d = Get_Point2(vbLf & "Chọn điểm chèn: ")
            ' Unlike the pick handlers, this handler does not clear SYS_GET_OUT2 before prompting,
            ' so a set flag shows the form again and nothing is drawn.
            If SYS_GET_OUT2 Then Me.Show() : Exit Sub
            'Vẽ
            HelpPFD.Draw_Main(PT.X, PT.Y)

            'Save Temp file
            File_Save_Temp()

            'vẽ BT trên cad
            Dim LX As Double = txtGEO_Lx.Text
            ' Each text box is converted to Double implicitly, so an empty or non-numeric entry
            ' throws here, after the cap has already been drawn and the temp file saved.
            Dim LY As Double = txtGEO_Ly.Text
            Dim H As Double = txtGEO_H.Text
            Dim Lx1 As Double = txtGEO_Lx1.Text
            Dim Ly1 As Double = txtGEO_Ly1.Text
            Dim Cx As Double = txtCOL_Cx.Text
            Dim Cy As Double = txtCOL_Cy.Text
            ' The column height is fixed at 660 and is not read from the form.
            Dim Cz As Double = "660"
            ' If the registry value is missing, GetValue returns Nothing, and converting Nothing
            ' to Double gives 0.
            Dim PTDai As Double = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "tonghopthep_Dai", Nothing)

            ' Values are joined unscaled with "^" as separator, for example "2000^2000^800^...",
            ' in the fixed order Lx, Ly, H, Lx1, Ly1, Cx, Cy, Cz, PTDai.
            Dim str000 As String = LX & "^" & LY & "^" & H & "^" & Lx1 & "^" & Ly1 & "^" & Cx & "^" & Cy & "^" & Cz & "^" & PTDai
            'insert block ảo & add xdata
            Call mdl_mongdon.Add_Line_Xdata_MONGCOC(0, 0, 1, 0, str000, PT.X, PT.Y)


            'Add xdata to polyline
            Dim PL = New Polyline()
            If PL Is Nothing Then Exit Sub
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Dim ed As Editor
            Using ts As Transaction = db.TransactionManager.StartTransaction()
                Dim btr As BlockTableRecord = TryCast(ts.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                ' Two vertices one unit apart along X make a short line starting at the insertion
                ' point. The line carries the cap data and is added to the current space inside
                ' the transaction.
                PL.AddVertexAt(0, New Point2d(0 + PT.X, 0 + PT.Y), 0, 0, 0)
                PL.AddVertexAt(1, New Point2d(1 + PT.X, 0 + PT.Y), 0, 0, 0)

                PL.Layer = "LA.BT"
                PL.ColorIndex = 7
                btr.AppendEntity(PL)
                ts.AddNewlyCreatedDBObject(PL, True)

                ' The first eight values are divided by 1000 before storage, so 2000 becomes 2.
                ' PTDai is stored as read.
                Dim m1 As Double = LX / 1000
                Dim m2 As Double = LY / 1000
                Dim m3 As Double = H / 1000
                Dim m4 As Double = Lx1 / 1000
                Dim m5 As Double = Ly1 / 1000
                Dim m6 As Double = Cx / 1000
                Dim m7 As Double = Cy / 1000
                Dim m8 As Double = Cz / 1000

                ' The order of this array must match whatever reads APP_XDATA_MONG_COC back;
                ' changing it shifts every value.
                Xdatas.AddXdata(PL, mdl_mong_coc.APP_XDATA_MONG_COC, {m1, m2, m3, m4, m5, m6, m7, m8, PTDai})
                ts.Commit()
            End Using

            'đóng form
            Me.Close()
            ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng sxCAD!")

            'Draw_Main_Setup
            Call SetLayerColor_SETUP()

        Else
            ' When the check fails, the Active_main form is shown modally through AutoCAD and
            ' nothing is drawn.
            Dim cv = New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cv)
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As System.EventArgs) Handles Button7.Click
        View_AutoCAD()
    End Sub

    ''' <summary>
    ''' Two picks give Lx1 and Ly1 as the rounded absolute X and Y distances between them. For
    ''' example, (100,50) and (1300,650) give 1200 and 600.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        'Lấy tọa độ
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Chọn điểm thứ nhất: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Chọn điểm thứ hai: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        txtGEO_Lx1.Text = Math.Round(Math.Abs(PT1.X - PT2.X))
        txtGEO_Ly1.Text = Math.Round(Math.Abs(PT1.Y - PT2.Y))

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' The left and right picks set Lx from their X difference only, and the bottom and top picks
    ''' set Ly from their Y difference only, so each pick can lie anywhere along its edge.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Me.Hide()
        'Lấy tọa độ
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên phải của đài cọc ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT3 As Point3d = Get_Point2(vbLf & "Chọn cạnh phía dưới của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT4 As Point3d = Get_Point2(vbLf & "Chọn cạnh phía trên của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        txtGEO_Lx.Text = Math.Round(Math.Abs(PT1.X - PT2.X))
        txtGEO_Ly.Text = Math.Round(Math.Abs(PT3.Y - PT4.Y))

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Sets the width and X offset of both the upper and lower beams from one set of picks. Button5
    ''' below does the same for the lower beam only.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As System.EventArgs) Handles Button4.Click
        Me.Hide()
        'Lấy tọa độ
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT3 As Point3d = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim B As Decimal = Math.Round(Math.Abs(PT2.X - PT3.X))
        Dim Lx As Decimal = CDbl(txtGEO_Lx.Text)
        ' The offset is the beam's centre measured from the cap's centre. For example, with
        ' Lx=2000, cap left edge at 100 and beam edges at 900 and 1300, the midpoint is 1100, so X
        ' = -1000 + (1100 - 100) = 0, a centred beam.
        Dim X As Decimal = (-Lx) / 2 + Math.Round((PT3.X + PT2.X) / 2 - PT1.X)
        txtGEO_Beam_BU.Text = B
        txtGEO_Beam_XU.Text = X

        txtGEO_Beam_BD.Text = B
        txtGEO_Beam_XD.Text = X

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Same picks and formula as Button4, but only BD and XD change, so the upper beam keeps its
    ''' values.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As System.EventArgs) Handles Button5.Click
        Me.Hide()
        'Lấy tọa độ
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT3 As Point3d = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim B As Decimal = Math.Round(Math.Abs(PT2.X - PT3.X))
        Dim Lx As Decimal = CDbl(txtGEO_Lx.Text)
        Dim X As Decimal = (-Lx) / 2 + Math.Round((PT3.X + PT2.X) / 2 - PT1.X)
        txtGEO_Beam_BD.Text = B
        txtGEO_Beam_XD.Text = X

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Vertical counterpart of Button4. The picks are the cap's bottom edge and the beam's bottom
    ''' and top edges. The result fills both the left and right beam fields with width and Y offset.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As System.EventArgs) Handles Button11.Click
        Me.Hide()
        'Lấy tọa độ
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT3 As Point3d = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim B As Decimal = Math.Round(Math.Abs(PT2.Y - PT3.Y))
        Dim Ly As Decimal = CDbl(txtGEO_Ly.Text)
        ' For example, with Ly=1600, cap bottom at 0 and beam edges at 700 and 900, Y = -800 + 800
        ' = 0.
        Dim Y As Decimal = (-Ly) / 2 + Math.Round((PT3.Y + PT2.Y) / 2 - PT1.Y)
        txtGEO_Beam_BL.Text = B
        txtGEO_Beam_YL.Text = Y

        txtGEO_Beam_BR.Text = B
        txtGEO_Beam_YR.Text = Y

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Same as Button11, but only the right-beam fields BR and YR change.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As System.EventArgs) Handles Button12.Click
        Me.Hide()
        'Lấy tọa độ
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT3 As Point3d = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim B As Decimal = Math.Round(Math.Abs(PT2.Y - PT3.Y))
        Dim Ly As Decimal = CDbl(txtGEO_Ly.Text)
        Dim Y As Decimal = (-Ly) / 2 + Math.Round((PT3.Y + PT2.Y) / 2 - PT1.Y)

        txtGEO_Beam_BR.Text = B
        txtGEO_Beam_YR.Text = Y

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Adds piles picked in one multi-point prompt, each stored as x,y offsets from the cap centre.
    ''' An empty selection ends the handler without touching the grid.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As System.EventArgs) Handles Button13.Click
        Me.Hide()
        'Lấy tọa độ
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên dưới của đài cọc ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT3 As New ArrayList
        PT3 = Get_Point2_Array2("Chọn các điểm tim cọc: ")
        If PT3.Count = 0 Then GoTo KetThuc
        Dim Lx As Integer = CDbl(txtGEO_Lx.Text)
        Dim Ly As Integer = CDbl(txtGEO_Ly.Text)

        For Each kp_pt As Point3d In PT3
            ' Assigning to Integer rounds the offset. For example, with Lx=2000, cap left edge at
            ' 0 and a pile at X=500, x = -1000 + 500 = -500.
            Dim x As Integer = -Lx / 2 + kp_pt.X - PT1.X
            Dim y As Integer = -Ly / 2 + kp_pt.Y - PT2.Y
            Dim c As Boolean = False
            ' A pile is skipped when a row already holds exactly the same x and y, so picking the
            ' same point twice adds one row.
            For q = 1 To dataPILE_Pile.RowCount
                If x = dataPILE_Pile.Item(1, q - 1).Value And y = dataPILE_Pile.Item(2, q - 1).Value Then
                    c = True

                    Exit For
                End If
            Next
            If Not c Then
                Dim n As Integer = 0
                ' Finds the largest number in column 0. On an empty grid n stays 0, so the first
                ' pile is numbered 1.
                For q = 1 To dataPILE_Pile.RowCount
                    If CInt(dataPILE_Pile.Item(0, q - 1).Value) > n Then n = CInt(dataPILE_Pile.Item(0, q - 1).Value)
                Next
                ' The grid is grown by RowCount, so it is driven directly and not bound to a data
                ' source.
                dataPILE_Pile.RowCount = dataPILE_Pile.RowCount + 1

                ' A new row is numbered one above the highest existing number.
                dataPILE_Pile.Item(0, dataPILE_Pile.RowCount - 1).Value = n + 1
                dataPILE_Pile.Item(1, dataPILE_Pile.RowCount - 1).Value = x
                dataPILE_Pile.Item(2, dataPILE_Pile.RowCount - 1).Value = y
            End If
        Next

        Call Get_Data()

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Removes the first selected pile row by copying each later row's three cells one row up and
    ''' then dropping the last row.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As System.EventArgs) Handles Button15.Click
        If Me.dataPILE_Pile.SelectedRows.Count = 0 Then Exit Sub
        Dim mytextbox As Integer = Me.dataPILE_Pile.SelectedRows(0).Index
        If mytextbox < 0 Then
            Exit Sub
        Else
            ' For example, with four rows and row 1 selected, row 1 takes row 2, row 2 takes row
            ' 3, then RowCount goes from 4 to 3.
            For i = mytextbox To dataPILE_Pile.RowCount - 2
                dataPILE_Pile.Item(0, i).Value = dataPILE_Pile.Item(0, i + 1).Value
                dataPILE_Pile.Item(1, i).Value = dataPILE_Pile.Item(1, i + 1).Value
                dataPILE_Pile.Item(2, i).Value = dataPILE_Pile.Item(2, i + 1).Value
            Next

            dataPILE_Pile.RowCount = dataPILE_Pile.RowCount - 1
            Get_Data()
        End If
    End Sub

    ''' <summary>
    ''' Appends a column to Data_Column_Table from the form fields. Shape is always 1 and sh1, sh2
    ''' and sh3 start at 0; the listbox and derived data are refreshed after the add.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim r As DataRow = Data_Column_Table.NewRow()

        r("shape") = 1
        r("cx") = CDbl(txtCOL_Cx.Text)
        r("cy") = CDbl(txtCOL_Cy.Text)
        r("x") = CDbl(txtCOL_X.Text)
        r("y") = CDbl(txtCOL_Y.Text)
        r("ncx") = CDbl(cboCOL_NCx.SelectedItem)
        r("ncy") = CDbl(cboCOL_NCy.SelectedItem)
        ' is_single is stored as the inverse of the "not single" checkbox.
        r("is_single") = Not chkCOL_isNotSingle.Checked

        r("f1") = CDbl(cboCOL_Fi1.SelectedItem)
        r("sh1") = 0
        r("f2") = CDbl(cboCOL_Fi2.SelectedItem)
        r("sh2") = 0
        r("f3") = CDbl(cboCOL_Fi3.SelectedItem)
        r("a3") = CDbl(txtCOL_A3.Text)
        r("sh3") = 0

        Data_Column_Table.Rows.Add(r)

        'Relist listbox
        Call Relist_Column_List()
        Call Get_Data()
    End Sub

    ''' <summary>
    ''' Overwrites the row whose table index equals the listbox index, so the listbox order built by
    ''' Relist_Column_List must match Data_Column_Table.Rows. Shape and the sh fields are left
    ''' unchanged.
    ''' </summary>
    Private Sub Button14_Click(sender As System.Object, e As System.EventArgs) Handles Button14.Click
        'Get index
        Dim index As Integer = lstCOL_col.SelectedIndex
        If index < 0 Then Exit Sub
        'Get datarow
        Dim r As DataRow = Data_Column_Table.Rows(index)
        'Editing
        r("cx") = CDbl(txtCOL_Cx.Text)
        r("cy") = CDbl(txtCOL_Cy.Text)
        r("x") = CDbl(txtCOL_X.Text)
        r("y") = CDbl(txtCOL_Y.Text)
        r("ncx") = CDbl(cboCOL_NCx.SelectedItem)
        r("ncy") = CDbl(cboCOL_NCy.SelectedItem)
        r("is_single") = Not chkCOL_isNotSingle.Checked

        r("f1") = CDbl(cboCOL_Fi1.SelectedItem)
        r("f2") = CDbl(cboCOL_Fi2.SelectedItem)
        r("f3") = CDbl(cboCOL_Fi3.SelectedItem)

        r("a3") = CDbl(txtCOL_A3.Text)

        'Relist listbox
        Call Relist_Column_List()
        Call Get_Data()
    End Sub

    ''' <summary>
    ''' Deletes the column at the listbox's selected index; with nothing selected the index is -1
    ''' and nothing happens.
    ''' </summary>
    Private Sub Button16_Click(sender As System.Object, e As System.EventArgs) Handles Button16.Click
        'Get index
        Dim index As Integer = lstCOL_col.SelectedIndex
        If index < 0 Then Exit Sub
        'Get datarow
        Dim r As DataRow = Data_Column_Table.Rows(index)
        'Delete
        r.Delete()

        'Relist listbox
        Call Relist_Column_List()
        Call Get_Data()
    End Sub

    ''' <summary>
    ''' Two picks locate the cap's left and bottom edges, and two opposite corners give the column.
    ''' The size is the corner distance, and the position is the column centre relative to the cap
    ''' centre.
    ''' </summary>
    Private Sub Button17_Click(sender As System.Object, e As System.EventArgs) Handles Button17.Click
        'Lấy tọa độ
        Me.Hide()
        SYS_GET_OUT2 = False
        Dim PT1 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT2 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên dưới của đài cọc ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT3 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái và phía dưới của Cột: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim PT4 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên phải và phía trên của Cột: ")
        If SYS_GET_OUT2 Then GoTo KetThuc

        Dim Lx As Integer = CDbl(txtGEO_Lx.Text)
        Dim Ly As Integer = CDbl(txtGEO_Ly.Text)

        txtCOL_Cx.Text = Math.Round(Math.Abs(PT3.X - PT4.X))
        txtCOL_Cy.Text = Math.Round(Math.Abs(PT3.Y - PT4.Y))

        ' For example, with Lx=2000, cap left at 0 and corners at X 800 and 1200, X = 1000 - 0 -
        ' 1000 = 0.
        txtCOL_X.Text = Math.Round(PT3.X / 2 + PT4.X / 2 - PT1.X - Lx / 2)
        txtCOL_Y.Text = Math.Round(PT3.Y / 2 + PT4.Y / 2 - PT2.Y - Ly / 2)

        Call Get_Data()

KetThuc:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Prepares and opens the quick-setup dialog modally with square/round section types, selecting
    ''' the first type.
    ''' </summary>
    Private Sub btn_new_project_Click(sender As Object, e As System.EventArgs) Handles btn_new_project.Click
        With frmQuick_Setting1
            .cboPILE_Section_Type.Items.Clear()
            .cboPILE_Section_Type.Items.Add("Cọc vuông")
            .cboPILE_Section_Type.Items.Add("Cọc tròn")
            .cboPILE_Section_Type.SelectedIndex = 0

            ' Index 1 selects the second entry in each list, so each list needs at least two
            ' items.
            .cboPile_Rows.SelectedIndex = 1
            .cboPile_Cols.SelectedIndex = 1
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Restores the control values saved under this settings key into the form's controls on load.
    ''' </summary>
    Private Sub frmMainPFD_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        RegistryHelper_lanhto.LoadAllSettings("sxCAD\mong_coc_new", Me)

    End Sub

    ''' <summary>
    ''' Shows a notice first, then opens the excel_coc form modally through AutoCAD.
    ''' </summary>
    Private Sub Button19_Click(sender As Object, e As System.EventArgs) Handles Button19.Click
        MsgBox("Chức năng đang được tiếp tục hoàn thiện...")
        Dim cv = New excel_coc
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cv)
    End Sub

    ''' <summary>
    ''' Calls KhoiTao for three names before running the quantity export, then closes the form.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As System.EventArgs) Handles Button10.Click
        KhoiTao("KL_DT_1")
        KhoiTao("KL_DT_2")
        KhoiTao("KL_DT_3")
        xuat_tien_luong_mong_coc()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Registers the AutoCAD command TLMC_SXCAD, which runs the same export as Button10 without the
    ''' KhoiTao calls or the form.
    ''' </summary>
    <CommandMethod("TLMC_SXCAD")>
    Public Sub Xuat_Tien_luong_Mong_coc1()
        xuat_tien_luong_mong_coc()
    End Sub

End Class
