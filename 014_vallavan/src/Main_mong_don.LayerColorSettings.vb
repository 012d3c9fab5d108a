' Keeps ten drawing layers in line with colors stored in the current user's registry, and shows
' those colors and several other stored settings on the form. Each color is held as a
' comma-separated "R,G,B" string under its own entry name. The CML command parses the ten strings
' into AutoCAD colors and creates or recolors the matching layers in one transaction.
' Open_Data_MAU parses the same strings into panel back colors. Mac_Dinh_Mau passes a default
' string for each of those ten entry names to Save_RGB_NAME_Regedit, and the constructor fills the
' panels and text boxes once the designer controls exist.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

    Dim DMS As New List(Of DuToan.DinhMuc)
    Public DKL As New List(Of DuToan.DinhMuc)
    Dim DGT As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Every registry read in this file goes to this key, so the entry names used by Mac_Dinh_Mau,
    ''' SetLayerColor_MD and Open_Data_MAU must match exactly for a color to round-trip.
    ''' </summary>
    Public REGEDIT_MD As String = "HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don"
    Public REGEDIT_MD_cu As String = "HKEY_CURRENT_USER\Software\sxCAD\mong_don"

    Dim x As Integer = 5
    Dim y As Integer = 5
    Dim algleft As Integer = 2
    Dim rr As Integer = 3

    Public KYHIEU As String = "MĐ"

    Public PATH_FILE_USER_STORE As String = ""

    Public NameVersion As String = ""

    <CommandMethod("CML")> _
    Public Sub SetLayerColor_MD()
        ' Any failing statement is skipped and execution goes on with the next one. A missing or
        ' malformed registry entry therefore leaves that slot of arrColors unset rather than
        ' stopping the command.
        On Error Resume Next
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        'Start a transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction
            'Get the layer table
            Dim layerTbl As LayerTable = DirectCast(tr.GetObject _
                (db.LayerTableId, OpenMode.ForRead), LayerTable)

            'Create an Array of layers & colors
            Dim arrLayers(9) As String

            ' The order here is the contract with arrColors: index i of both arrays describes the
            ' same layer, and the loop below pairs them only by index.
            arrLayers(0) = "LA.BT"
            arrLayers(1) = "LA.DIM"
            arrLayers(2) = "LA.DUT"
            arrLayers(3) = "LA.KHAC"
            arrLayers(4) = "LA.MC"
            arrLayers(5) = "LA.TC"
            arrLayers(6) = "LA.TD"
            arrLayers(7) = "LA.TEXT"
            arrLayers(8) = "LA.TEXT.MC"
            arrLayers(9) = "LA.TRUC"


            ' Filled in the same index order as arrLayers; each slot comes from the registry entry
            ' named after that layer's suffix, for example RGB_TEXT_MC for LA.TEXT.MC.
            Dim arrColors(9) As Color
            Dim sep = ","

            ' The string is split on commas and each part is converted to a byte by Color.FromRgb.
            ' For example, "255,127,0" gives the parts "255", "127" and "0", which become red 255,
            ' green 127 and blue 0. The string needs at least three parts, each within 0 to 255,
            ' or the assignment fails and is skipped.
            Dim s As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_BT", Nothing)
            Dim rgb() As String = Split(s, sep)
            arrColors(0) = Color.FromRgb(rgb(0).ToString, rgb(1).ToString, rgb(2).ToString)

            Dim s1 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DIM", Nothing)
            Dim rgb1() As String = Split(s1, sep)
            arrColors(1) = Color.FromRgb(rgb1(0).ToString, rgb1(1).ToString, rgb1(2).ToString)

            Dim s2 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DUT", Nothing)
            Dim rgb2() As String = Split(s2, sep)
            arrColors(2) = Color.FromRgb(rgb2(0).ToString, rgb2(1).ToString, rgb2(2).ToString)

            Dim s3 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_KHAC", Nothing)
            Dim rgb3() As String = Split(s3, sep)
            arrColors(3) = Color.FromRgb(rgb3(0).ToString, rgb3(1).ToString, rgb3(2).ToString)

            Dim s4 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_MC", Nothing)
            Dim rgb4() As String = Split(s4, sep)
            arrColors(4) = Color.FromRgb(rgb4(0).ToString, rgb4(1).ToString, rgb4(2).ToString)

            Dim s5 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TC", Nothing)
            Dim rgb5() As String = Split(s5, sep)
            arrColors(5) = Color.FromRgb(rgb5(0).ToString, rgb5(1).ToString, rgb5(2).ToString)

            Dim s6 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TD", Nothing)
            Dim rgb6() As String = Split(s6, sep)
            arrColors(6) = Color.FromRgb(rgb6(0).ToString, rgb6(1).ToString, rgb6(2).ToString)

            Dim s7 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT", Nothing)
            Dim rgb7() As String = Split(s7, sep)
            arrColors(7) = Color.FromRgb(rgb7(0).ToString, rgb7(1).ToString, rgb7(2).ToString)

            Dim s8 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT_MC", Nothing)
            Dim rgb8() As String = Split(s8, sep)
            arrColors(8) = Color.FromRgb(rgb8(0).ToString, rgb8(1).ToString, rgb8(2).ToString)

            Dim s9 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TRUC", Nothing)
            Dim rgb9() As String = Split(s9, sep)
            arrColors(9) = Color.FromRgb(rgb9(0).ToString, rgb9(1).ToString, rgb9(2).ToString)


            'iterate through the array to get all layer names
            For i As Integer = 0 To arrLayers.Length - 1
                'This code will change the color of your layer if it already exists 
                If layerTbl.Has(arrLayers(i)) = False Then
                    'If layer does not exist then add layer 
                    Using layerTblRecord As New LayerTableRecord()
                        ' A new record gets both its name and its color before it is added, so a
                        ' freshly created layer already carries the registry color.
                        layerTblRecord.Name = arrLayers(i)
                        layerTblRecord.Color = arrColors(i)
                        'check to see if current layer table is open for write
                        If layerTbl.IsWriteEnabled = False Then
                            ' The layer table was opened for read. Opening it again for write in
                            ' the same transaction upgrades that open, which Add needs, and it is
                            ' done at most once because the check fails after the first upgrade.
                            tr.GetObject(db.LayerTableId, OpenMode.ForWrite)
                        End If

                        'Add the record and set the transaction
                        layerTbl.Add(layerTblRecord)
                        ' Registers the new record with the transaction, so it is committed or
                        ' rolled back together with the other changes.
                        tr.AddNewlyCreatedDBObject(layerTblRecord, True)
                    End Using
                Else
                    ' An existing layer keeps its other properties; only its color is replaced, so
                    ' running CML again just reapplies the current registry colors.
                    Dim tblRec As LayerTableRecord = _
                    DirectCast(tr.GetObject(layerTbl(arrLayers(i)), _
                    OpenMode.ForWrite), LayerTableRecord)
                    'if the layer exists just the color will be updated 
                    tblRec.Color = arrColors(i)
                End If
            Next

            ' Without Commit, disposing the transaction rolls back every new layer and color
            ' change made above.
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the default "R,G,B" string for each of the ten color entries that SetLayerColor_MD
    ''' and Open_Data_MAU read. Several layers share one gray, for example "101,101,101" for DIM,
    ''' DUT and TRUC.
    ''' </summary>
    Public Sub Mac_Dinh_Mau()
        Call Save_RGB_NAME_Regedit("RGB_BT", "255,255,255")
        Call Save_RGB_NAME_Regedit("RGB_DIM", "101,101,101")
        Call Save_RGB_NAME_Regedit("RGB_DUT", "101,101,101")
        Call Save_RGB_NAME_Regedit("RGB_KHAC", "102,102,102")
        Call Save_RGB_NAME_Regedit("RGB_MC", "255,0,255")
        Call Save_RGB_NAME_Regedit("RGB_TC", "0,255,0")
        Call Save_RGB_NAME_Regedit("RGB_TD", "255,127,0")
        Call Save_RGB_NAME_Regedit("RGB_TEXT", "191,255,0")
        Call Save_RGB_NAME_Regedit("RGB_TEXT_MC", "0,255,191")
        Call Save_RGB_NAME_Regedit("RGB_TRUC", "101,101,101")
    End Sub

    ''' <summary>
    ''' InitializeComponent has to run first, because both loaders assign to designer controls that
    ''' do not exist before it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Call Open_Data_MAU()
        Call Open_Data_text()
    End Sub

    ''' <summary>
    ''' Mirrors the parsing in SetLayerColor_MD, but builds System.Drawing colors for the preview
    ''' panels. A failing entry is skipped, so that panel keeps whatever back color it already had.
    ''' </summary>
    Public Sub Open_Data_MAU()
        On Error Resume Next
        Dim sep = ","

        Dim s As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_BT", Nothing)
        Dim rgb() As String = Split(s, sep)
        ' FromArgb with three arguments gives a fully opaque color. The three strings are
        ' converted to integers, so "0,255,191" shows as red 0, green 255 and blue 191.
        pn_BT.BackColor = System.Drawing.Color.FromArgb(rgb(0).ToString, rgb(1).ToString, rgb(2).ToString)

        Dim s1 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DIM", Nothing)
        Dim rgb1() As String = Split(s1, sep)
        pn_DIM.BackColor = System.Drawing.Color.FromArgb(rgb1(0).ToString, rgb1(1).ToString, rgb1(2).ToString)

        Dim s2 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_DUT", Nothing)
        Dim rgb2() As String = Split(s2, sep)
        pn_DUT.BackColor = System.Drawing.Color.FromArgb(rgb2(0).ToString, rgb2(1).ToString, rgb2(2).ToString)

        Dim s3 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_KHAC", Nothing)
        Dim rgb3() As String = Split(s3, sep)
        pn_KHAC.BackColor = System.Drawing.Color.FromArgb(rgb3(0).ToString, rgb3(1).ToString, rgb3(2).ToString)

        Dim s4 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_MC", Nothing)
        Dim rgb4() As String = Split(s4, sep)
        pn_MC.BackColor = System.Drawing.Color.FromArgb(rgb4(0).ToString, rgb4(1).ToString, rgb4(2).ToString)

        Dim s5 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TC", Nothing)
        Dim rgb5() As String = Split(s5, sep)
        pn_TC.BackColor = System.Drawing.Color.FromArgb(rgb5(0).ToString, rgb5(1).ToString, rgb5(2).ToString)

        Dim s6 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TD", Nothing)
        Dim rgb6() As String = Split(s6, sep)
        pn_TD.BackColor = System.Drawing.Color.FromArgb(rgb6(0).ToString, rgb6(1).ToString, rgb6(2).ToString)

        Dim s7 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT", Nothing)
        Dim rgb7() As String = Split(s7, sep)
        pn_TEXT.BackColor = System.Drawing.Color.FromArgb(rgb7(0).ToString, rgb7(1).ToString, rgb7(2).ToString)

        Dim s8 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TEXT_MC", Nothing)
        Dim rgb8() As String = Split(s8, sep)
        pn_TEXT_MC.BackColor = System.Drawing.Color.FromArgb(rgb8(0).ToString, rgb8(1).ToString, rgb8(2).ToString)

        Dim s9 As String = My.Computer.Registry.GetValue(REGEDIT_MD, "RGB_TRUC", Nothing)
        Dim rgb9() As String = Split(s9, sep)
        pn_TRUC.BackColor = System.Drawing.Color.FromArgb(rgb9(0).ToString, rgb9(1).ToString, rgb9(2).ToString)


    End Sub

    ''' <summary>
    ''' Copies seven stored values straight into their text boxes with no parsing. If one read or
    ''' assignment fails, only that box is skipped and the rest are still filled.
    ''' </summary>
    Public Sub Open_Data_text()
        On Error Resume Next
        txt_Neo_thep_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "Neo_thep_MD", Nothing)
        txt_thep_chan_Cot_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "thep_chan_Cot_MD", Nothing)
        txt_baove_thep_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "baove_thep_MD", Nothing)
        txt_hatch_bt_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "hatch_bt_MD", Nothing)
        txt_caochu_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "caochu_MD", Nothing)
        txt_kc2dim_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "kc2dim_MD", Nothing)
        txt_ky_hieu_rai_thep_MD.Text = My.Computer.Registry.GetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", Nothing)
    End Sub

    ''' <summary>
    ''' Delegates all work to tong_hop_kl; nothing from this form's fields is passed explicitly.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Call tong_hop_kl()
    End Sub

End Class
