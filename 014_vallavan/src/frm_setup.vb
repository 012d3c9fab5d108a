' Provides an AutoCAD setup dialog that stores drafting defaults and layer colours as values under
' one HKEY_CURRENT_USER registry key, and applies those colours to drawing layers. The command
' method opens the form modally. The constructor and the Load handler fill the text boxes and
' colour panels from the registry. Each colour panel writes its "R,G,B" string to the registry as
' soon as a colour is picked, while the text values are written only when one of the two buttons
' is pressed. SetLayerColor1 reads the ten RGB strings back and creates or recolours the matching
' layers in one transaction.
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Public Class frm_setup
    ''' <summary>
    ''' Every read and write in this class targets this key. Registry.SetValue creates the key if it
    ''' is absent, and GetValue with a default of Nothing returns Nothing when the key or the value
    ''' name is missing.
    ''' </summary>
    Public REGEDIT_MD As String = "HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don"
    <CommandMethod("SSETUP_SXCAD")>
    Public Sub sxCAD_SETUP() ' This method can have any name
        ' A fresh form is built on each run, so its constructor re-reads the registry and the
        ' dialog always opens with the stored values rather than leftovers from an earlier
        ' session.
        Dim setup_mong_don As New vallavan.frm_setup
        ' ShowModalDialog blocks until the form closes, so the message below is printed only after
        ' the user leaves the dialog, whichever way it was closed.
        acadApp.ShowModalDialog(setup_mong_don)
        Dim ed As Editor = acadApp.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng sxCAD!")
    End Sub

    Private Sub btn_mac_dinh_md_Click(sender As Object, e As EventArgs) Handles btn_mac_dinh_md.Click
        ' Integers are assigned to Text through implicit conversion, so the boxes show "30", "300"
        ' and so on.
        txt_Neo_thep_MD.Text = 30
        txt_thep_chan_Cot_MD.Text = 300
        txt_baove_thep_MD.Text = 25
        txt_hatch_bt_MD.Text = 10
        txt_caochu_MD.Text = 70
        txt_kc2dim_MD.Text = 150
        txt_ky_hieu_rai_thep_MD.Text = "a"
        ' These calls pass Integer values, which the registry stores as numbers, whereas
        ' Set_up_thong_so_MD stores the same names as strings. Readers therefore get whichever
        ' kind was written last, and assigning either kind to a TextBox converts it to text.
        My.Computer.Registry.SetValue(REGEDIT_MD, "Neo_thep_MD", 30)
        My.Computer.Registry.SetValue(REGEDIT_MD, "thep_chan_Cot_MD", 300)
        My.Computer.Registry.SetValue(REGEDIT_MD, "baove_thep_MD", 25)
        My.Computer.Registry.SetValue(REGEDIT_MD, "hatch_bt_MD", 10)
        My.Computer.Registry.SetValue(REGEDIT_MD, "caochu_MD", 70)
        My.Computer.Registry.SetValue(REGEDIT_MD, "kc2dim_MD", 150)
        My.Computer.Registry.SetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", "a")

        txt_chu_shop_thep.Text = 200
        My.Computer.Registry.SetValue(REGEDIT_MD, "chu_shop_thep", 200)

        ' Resets the ten RGB strings before the layer step runs, so the colours applied next are
        ' the defaults and not the user's earlier picks. The panels are not repainted because the
        ' form closes right after.
        Mac_Dinh_Mau()
        SetLayerColor_SETUP()
        Dim ed As Editor = acadApp.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Áp dụng mặc định thành công !")
        Me.Close()

    End Sub

    Private Sub pn_BT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_BT.MouseClick
        ' Picking a colour saves it at once, so it stays in the registry even if the form is then
        ' closed without pressing either button. Cancelling the dialog changes nothing. The other
        ' nine panel handlers follow the same pattern, each with its own value name.
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_BT.BackColor = ColorDialog1.Color
            ' Byte components are joined with commas, for example R=255, G=127, B=0 becomes
            ' "255,127,0", which is the format Split parses in Open_Data_MAU and SetLayerColor1.
            Save_RGB_NAME_Regedit("RGB_BT", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_DIM_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DIM.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_DIM.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_DIM", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_DUT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DUT.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_DUT.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_DUT", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_KHAC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_KHAC.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_KHAC.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_KHAC", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub


    Private Sub pn_MC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_MC.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_MC.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_MC", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_TC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TC.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_TC.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_TC", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_TD_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TD.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_TD.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_TD", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_TEXT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TEXT.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_TEXT.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_TEXT", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_TEXT_MC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TEXT_MC.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_TEXT_MC.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_TEXT_MC", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub

    Private Sub pn_TRUC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TRUC.MouseClick
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            pn_TRUC.BackColor = ColorDialog1.Color
            Save_RGB_NAME_Regedit("RGB_TRUC", ColorDialog1.Color.R & "," & ColorDialog1.Color.G & "," & ColorDialog1.Color.B)
        End If
    End Sub
    ''' <summary>
    ''' Writes NoiDung as a string value named Name_Value under REGEDIT_MD, overwriting any earlier
    ''' value of that name.
    ''' </summary>
    Public Sub Save_RGB_NAME_Regedit(Name_Value As String, NoiDung As String)
        My.Computer.Registry.SetValue(REGEDIT_MD, Name_Value, NoiDung)
    End Sub

    ''' <summary>
    ''' Precondition: all ten RGB values must exist and each must hold three comma-separated numbers
    ''' from 0 to 255. A missing value splits into a single element, so index 1 throws, and an
    ''' out-of-range part fails FromRgb. Either way the exception leaves before Commit, the
    ''' transaction is disposed uncommitted, and no layer is changed. Mac_Dinh_Mau or the panel
    ''' handlers create these values.
    ''' </summary>
    Public Sub SetLayerColor1()
        Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim lt As LayerTable
            lt = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
            ' The order of these names must match the Layer_color indices filled below, because
            ' the loop pairs them by position through N.
            Dim sLayer As String() = New String() {"LA.BT", "LA.DIM", "LA.DUT", "LA.KHAC",
            "LA.MC", "LA.TC", "LA.TD", "LA.TEXT", "LA.TEXT.MC", "LA.TRUC"}

            ' The VB upper bound of 9 gives ten slots, one per layer name.
            Dim Layer_color As Autodesk.AutoCAD.Colors.Color() = New Autodesk.AutoCAD.Colors.Color(9) {}
            Dim d As String = ","

            Dim RGB_BT As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_BT", Nothing)
            Dim bt() As String = Split(RGB_BT, d)
            ' The string parts are converted implicitly to the Byte arguments of FromRgb, so
            ' "255,0,255" yields a true-colour magenta.
            Layer_color(0) = Autodesk.AutoCAD.Colors.Color.FromRgb(bt(0).ToString, bt(1).ToString, bt(2).ToString)
            Dim RGB_DIM As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DIM", Nothing)
            Dim [dim]() As String = Split(RGB_DIM, d)
            Layer_color(1) = Autodesk.AutoCAD.Colors.Color.FromRgb([dim](0).ToString, [dim](1).ToString, [dim](2).ToString)

            Dim RGB_DUT As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DUT", Nothing)
            Dim dut() As String = Split(RGB_DUT, d)
            Layer_color(2) = Autodesk.AutoCAD.Colors.Color.FromRgb(dut(0).ToString, dut(1).ToString, dut(2).ToString)
            Dim RGB_KHAC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_KHAC", Nothing)
            Dim khac() As String = Split(RGB_KHAC, d)
            Layer_color(3) = Autodesk.AutoCAD.Colors.Color.FromRgb(khac(0).ToString, khac(1).ToString, khac(2).ToString)
            Dim RGB_MC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_MC", Nothing)
            Dim mc() As String = Split(RGB_MC, d)
            Layer_color(4) = Autodesk.AutoCAD.Colors.Color.FromRgb(mc(0).ToString, mc(1).ToString, mc(2).ToString)
            Dim RGB_TC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TC", Nothing)
            Dim tc() As String = Split(RGB_TC, d)
            Layer_color(5) = Autodesk.AutoCAD.Colors.Color.FromRgb(tc(0).ToString, tc(1).ToString, tc(2).ToString)
            Dim RGB_TD As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TD", Nothing)
            Dim td() As String = Split(RGB_TD, d)
            Layer_color(6) = Autodesk.AutoCAD.Colors.Color.FromRgb(td(0).ToString, td(1).ToString, td(2).ToString)
            Dim RGB_TEXT As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT", Nothing)
            Dim text_rgb() As String = Split(RGB_TEXT, d)
            Layer_color(7) = Autodesk.AutoCAD.Colors.Color.FromRgb(text_rgb(0).ToString, text_rgb(1).ToString, text_rgb(2).ToString)
            Dim RGB_TEXT_MC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT_MC", Nothing)
            Dim text_mc() As String = Split(RGB_TEXT_MC, d)
            Layer_color(8) = Autodesk.AutoCAD.Colors.Color.FromRgb(text_mc(0).ToString, text_mc(1).ToString, text_mc(2).ToString)
            Dim RGB_TRUC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TRUC", Nothing)
            Dim truc() As String = Split(RGB_TRUC, d)
            Layer_color(9) = Autodesk.AutoCAD.Colors.Color.FromRgb(truc(0).ToString, truc(1).ToString, truc(2).ToString)

            Dim N As Integer = 0
            ' Layers that already exist only get their colour replaced, and their other properties
            ' are left as they are. Missing layers are created with the default properties of a
            ' new record.
            For Each layer_name In sLayer
                If lt.Has(layer_name) Then

                    Dim ltr As LayerTableRecord
                    ltr = tr.GetObject(lt(layer_name), OpenMode.ForWrite)
                    ltr.Color = Layer_color(N)
                Else

                    Using ltr As New LayerTableRecord
                        ltr.Name = layer_name
                        ltr.Color = Layer_color(N)
                        ' LayerTable.Add requires the table to be open for write. Opening it again
                        ' ForWrite in the same transaction upgrades the earlier read open, and the
                        ' check skips this after the first new layer.
                        If Not lt.IsWriteEnabled Then
                            tr.GetObject(db.LayerTableId, OpenMode.ForWrite)
                        End If
                        lt.Add(ltr)
                        ' Registering the new record with the transaction lets it commit or abort
                        ' along with the colour changes. Leaving the Using block afterward only
                        ' closes the record, which is now owned by the database.
                        tr.AddNewlyCreatedDBObject(ltr, True)
                    End Using
                End If
                ' N advances for every name, whether the layer was found or created, so it stays
                ' aligned with the colour array.
                N = N + 1
            Next
            ' Without this commit, disposing the transaction would roll back every colour change
            ' and every new layer.
            tr.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Default colours in the same "R,G,B" format, written as strings and keyed by the same ten
    ''' value names the panels and SetLayerColor1 use.
    ''' </summary>
    Public Sub Mac_Dinh_Mau()
        Save_RGB_NAME_Regedit("RGB_BT", "255,255,255")
        Save_RGB_NAME_Regedit("RGB_DIM", "101,101,101")
        Save_RGB_NAME_Regedit("RGB_DUT", "101,101,101")
        Save_RGB_NAME_Regedit("RGB_KHAC", "102,102,102")
        Save_RGB_NAME_Regedit("RGB_MC", "255,0,255")
        Save_RGB_NAME_Regedit("RGB_TC", "0,255,0")
        Save_RGB_NAME_Regedit("RGB_TD", "255,127,0")
        Save_RGB_NAME_Regedit("RGB_TEXT", "191,255,0")
        Save_RGB_NAME_Regedit("RGB_TEXT_MC", "0,255,191")
        Save_RGB_NAME_Regedit("RGB_TRUC", "101,101,101")
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Loading here, after InitializeComponent, requires the panels and text boxes to exist
        ' already. The panel colours are loaded only at this point, while the text values are
        ' loaded again in the Load handler.
        Open_Data_MAU()
        Open_Data_text()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub Open_Data_MAU()
        ' With Resume Next, a missing or malformed value causes only that panel's statements to be
        ' skipped, leaving it at its designer colour, and loading carries on with the next panel.
        On Error Resume Next
        Dim d As String = ","

        Dim RGB_BT As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_BT", Nothing)
        Dim bt() As String = Split(RGB_BT, d)
        ' FromArgb with three arguments builds an opaque colour, and the string parts are
        ' converted to Integer. A part above 255 raises an error that Resume Next then skips.
        pn_BT.BackColor = System.Drawing.Color.FromArgb(bt(0).ToString, bt(1).ToString, bt(2).ToString)

        Dim RGB_DIM As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DIM", Nothing)
        Dim [dim]() As String = Split(RGB_DIM, d)
        pn_DIM.BackColor = System.Drawing.Color.FromArgb([dim](0).ToString, [dim](1).ToString, [dim](2).ToString)

        Dim RGB_DUT As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DUT", Nothing)
        Dim dut() As String = Split(RGB_DUT, d)
        pn_DUT.BackColor = System.Drawing.Color.FromArgb(dut(0).ToString, dut(1).ToString, dut(2).ToString)

        Dim RGB_KHAC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_KHAC", Nothing)

        Dim khac() As String = Split(RGB_KHAC, d)
        pn_KHAC.BackColor = System.Drawing.Color.FromArgb(khac(0).ToString, khac(1).ToString, khac(2).ToString)


        Dim RGB_MC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_MC", Nothing)

        Dim mc() As String = Split(RGB_MC, d)
        pn_MC.BackColor = System.Drawing.Color.FromArgb(mc(0).ToString, mc(1).ToString, mc(2).ToString)

        Dim RGB_TC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TC", Nothing)

        Dim tc() As String = Split(RGB_TC, d)
        pn_TC.BackColor = System.Drawing.Color.FromArgb(tc(0).ToString, tc(1).ToString, tc(2).ToString)
        Dim RGB_TD As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TD", Nothing)

        Dim td() As String = Split(RGB_TD, d)
        pn_TD.BackColor = System.Drawing.Color.FromArgb(td(0).ToString, td(1).ToString, td(2).ToString)

        Dim RGB_TEXT As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT", Nothing)

        Dim text_rgb() As String = Split(RGB_TEXT, d)
        pn_TEXT.BackColor = System.Drawing.Color.FromArgb(text_rgb(0).ToString, text_rgb(1).ToString, text_rgb(2).ToString)
        Dim RGB_TEXT_MC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT_MC", Nothing)

        Dim text_mc() As String = Split(RGB_TEXT_MC, d)

        pn_TEXT_MC.BackColor = System.Drawing.Color.FromArgb(text_mc(0).ToString, text_mc(1).ToString, text_mc(2).ToString)
        Dim RGB_TRUC As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TRUC", Nothing)

        Dim truc() As String = Split(RGB_TRUC, d)
        pn_TRUC.BackColor = System.Drawing.Color.FromArgb(truc(0).ToString, truc(1).ToString, truc(2).ToString)

    End Sub

    Public Sub Open_Data_text()
        ' A value name that does not exist returns Nothing, which leaves the box empty, and any
        ' conversion error is skipped, so every box is still attempted.
        On Error Resume Next
        txt_Neo_thep_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "Neo_thep_MD", Nothing)
        txt_thep_chan_Cot_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "thep_chan_Cot_MD", Nothing)
        txt_baove_thep_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "baove_thep_MD", Nothing)
        txt_hatch_bt_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "hatch_bt_MD", Nothing)
        txt_caochu_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "caochu_MD", Nothing)
        txt_kc2dim_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "kc2dim_MD", Nothing)

        txt_ky_hieu_rai_thep_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", Nothing)

        txt_chu_shop_thep.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "chu_shop_thep", Nothing)


    End Sub

    ''' <summary>
    ''' Colours were already stored by the panel handlers, so only the text values are saved here
    ''' before the layer step.
    ''' </summary>
    Private Sub btn_DongY_Click(sender As Object, e As EventArgs) Handles btn_DongY.Click
        Set_up_thong_so_MD()
        SetLayerColor_SETUP()
        Dim ed As Editor = acadApp.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Áp dụng thành công !")
        Me.Close()

    End Sub
    ''' <summary>
    ''' Stores each box exactly as typed, as a string with no validation or trimming, so an empty
    ''' box writes an empty value that later readers must tolerate.
    ''' </summary>
    Public Sub Set_up_thong_so_MD()

        My.Computer.Registry.SetValue(REGEDIT_MD, "Neo_thep_MD", txt_Neo_thep_MD.Text)
        My.Computer.Registry.SetValue(REGEDIT_MD, "thep_chan_Cot_MD", txt_thep_chan_Cot_MD.Text)
        My.Computer.Registry.SetValue(REGEDIT_MD, "baove_thep_MD", txt_baove_thep_MD.Text)
        My.Computer.Registry.SetValue(REGEDIT_MD, "hatch_bt_MD", txt_hatch_bt_MD.Text)
        My.Computer.Registry.SetValue(REGEDIT_MD, "caochu_MD", txt_caochu_MD.Text)
        My.Computer.Registry.SetValue(REGEDIT_MD, "kc2dim_MD", txt_kc2dim_MD.Text)
        My.Computer.Registry.SetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", txt_ky_hieu_rai_thep_MD.Text)

        My.Computer.Registry.SetValue(REGEDIT_MD, "chu_shop_thep", txt_chu_shop_thep.Text)


    End Sub

    ''' <summary>
    ''' Re-reads the text values when the form is shown, overwriting anything placed in the boxes
    ''' since construction. The panel colours are not reloaded here.
    ''' </summary>
    Private Sub frm_setup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Open_Data_text()
    End Sub
End Class
