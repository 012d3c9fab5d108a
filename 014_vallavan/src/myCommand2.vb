' Registers the AutoCAD command VMC_SXCAD. It rebuilds the module tables, calls molFile2 to fill
' them, sets up the drawing environment, loads frmMain1c and shows it modally. The order is fixed:
' schemas are built first, then File_Open_Temp runs, then the combos are set and Update_Value runs
' while SYS_Load_File_Status2 is True. The closing message is written only after the dialog
' returns. State passes through molSYS_VAR2's tables and the single shared form, not through
' parameters.
Imports System
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices


''' <summary>
''' Keeps no instance fields, so everything the command touches lives in the modules.
''' </summary>
Public Class myCommand2
    'ko tao them parameter
    '-_______________________________________________________________VE MAT BANG MONG COC
    Public Sub Data_Format()
        '--data pilecap
        molSYS_VAR2.Data_Pilecap_Table = New DataTable("pilecap")
        ' None of these tables sets a primary key, so rows are found only by position or by
        ' scanning.
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("label", GetType(String))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("so_canh", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("phuong_ve", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("phuong_chinh", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("lx", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("ly", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("lx1", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("ly1", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("h", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("pile_shape", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("pile_size", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_x_section", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_lap_at_bottom", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("lap_lenght", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("ht", GetType(Integer))
        ' el is the only Decimal column here. Values stored into the Integer columns are converted
        ' by the DataTable, so fractions are not kept.
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("el", GetType(Decimal))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_left", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_right", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_up", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_down", GetType(Boolean))
        ' There are four beam blocks of three fields each, and the suffixes l, r, u and d pair
        ' with the is_have_beam_left, right, up and down flags.
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_xl", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_bl", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_hl", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_xr", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_br", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_hr", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_xu", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_bu", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_hu", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_xd", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_bd", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_hd", GetType(Integer))

        molSYS_VAR2.Data_Pile_Table = New DataTable("pile")
        molSYS_VAR2.Data_Pile_Table.Columns.Add("id", GetType(Integer))
        ' A seed of 1 with the default step numbers rows 1, 2, 3 in insertion order when id is
        ' left unset. Clearing rows does not restart the counter, but this method builds a new
        ' table, so each run starts again at 1.
        With molSYS_VAR2.Data_Pile_Table.Columns.Item("id")
            .AutoIncrement = True
            .AutoIncrementSeed = 1

        End With
        molSYS_VAR2.Data_Pile_Table.Columns.Add("x", GetType(Integer))
        molSYS_VAR2.Data_Pile_Table.Columns.Add("y", GetType(Integer))
        'data rebar
        molSYS_VAR2.Data_Rebar_Table = New DataTable("rebar")
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("is_have_top_bar", GetType(Boolean))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("is_have_mid_bar", GetType(Boolean))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("is_have_typical_bar", GetType(Boolean))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("is_have_basement_floor", GetType(Boolean))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("fxb", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("axb", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("shxb", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("fyb", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("ayb", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("shyb", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("fxt", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("axt", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("shxt", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("fyt", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("ayt", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("shyt", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("fm", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("am", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("shm", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("ft", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("at", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("sht", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("sht2", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("sht3", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("sht4", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("bend_lenght", GetType(Integer))
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("basement_floor_thick", GetType(Integer))

        '--column  
        molSYS_VAR2.Data_Column_Table = New DataTable("column")
        molSYS_VAR2.Data_Column_Table.Columns.Add("id", GetType(Integer))
        With molSYS_VAR2.Data_Column_Table.Columns.Item("id")
            .AutoIncrement = True
            .AutoIncrementSeed = 1

        End With
        molSYS_VAR2.Data_Column_Table.Columns.Add("shape", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("cx", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("cy", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("x", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("y", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("ncx", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("ncy", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("is_single", GetType(Boolean))
        molSYS_VAR2.Data_Column_Table.Columns.Add("f1", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("sh1", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("f2", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("sh2", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("f3", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("a3", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("sh3", GetType(Integer))

        'MAKE DEFAULT DATA
        molFile2.Default_Data()
    End Sub
    ''' <summary>
    ''' The attribute makes the method reachable by typing VMC_SXCAD in the active drawing.
    ''' </summary>
    <CommandMethod("VMC_SXCAD")> _
    Public Sub Ve_Mong_Coc()
        ' The tables are rebuilt before File_Open_Temp, so whatever it loads goes into fresh
        ' tables, not leftovers from an earlier run.
        Data_Format()
        molFile2.File_Open_Temp()

        ' This needs an active document. The editor is kept so the message can be written after
        ' the dialog closes.
        Dim ed As Editor = _
          Core.Application.DocumentManager.MdiActiveDocument.Editor

        'Khoi tao layer
        molDRAW_ORG2.Khoi_Tao_Moi_Truong_Do_Hoa2()
        'LOAD DATA TO FORM
        molSYS_VAR2.SYS_Load_File_Status2 = True

        With molSYS_VAR21.frmMain1c
            ' The form is one shared instance, so clearing first keeps repeated runs from adding
            ' the two entries again.
            .cboPILE_Section_Type.Items.Clear()
            .cboPILE_Section_Type.Items.Add("Cọc vuông")
            .cboPILE_Section_Type.Items.Add("Cọc tròn")
        
            ' Preselects 22 in four bar combos, 12 in Fm and Ft, and 22, 22 and 6 in the column
            ' combos. Update_Value runs afterwards, so any value it sets on these combos wins.
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fxb, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fyb, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fxt, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fyt, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fm, 12)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Ft, 12)

            molFunc2.Form_Select_Combo_by_Item(.cboCOL_Fi1, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboCOL_Fi2, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboCOL_Fi3, 6)

            molFunc2.Update_Value()
        End With
        molSYS_VAR2.SYS_Load_File_Status2 = False
        '-hien thi form nhap 
        molSYS_VAR21.frmMain1c.ShowDialog()


        ' vbLf starts the text on a new line in the command window.
        ed.WriteMessage(vbLf & molSYS_VAR2.SYS_SAY_HELLO2)

    End Sub

End Class
