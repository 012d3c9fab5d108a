' Defines the AutoCAD command VMC_SXCAD. It rebuilds four module-level DataTables in molSYS_VAR2
' (pile cap, pile, rebar and column), then calls molFile2.Default_Data and
' molFile2.File_Open_Temp. After that it prepares the shared frmMain1c form and shows it modally.
' Data_Format must run first on each invocation, because it replaces every table with a new one
' that holds only column definitions and defaults. The form instances live in molSYS_VAR21 and are
' created once, so they keep their state between runs of the command.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports sxFND_mol2.molPilecap

''' <summary>
''' Holds the table schema builder and the command entry point; Ve_Mong_Coc is the only member
''' registered with AutoCAD.
''' </summary>
Public Class myCommand2

    '===============================================================================================================================
    'VMC_SXCAD ====================================================================================================================
    '===============================================================================================================================
    Public Sub Data_Format()
        '------------------------------------------------------------------
        'Pile Cap
        molSYS_VAR2.Data_Pilecap_Table = New DataTable("pilecap")

        'lable tu dong cho phep cho nguoi dung tu nhap
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("label", GetType(String))

        ' Columns added without a DefaultValue, like this one, hold DBNull in a new row until set,
        ' so code reading them must handle DBNull rather than expect 0 or False.
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("so_canh", GetType(Integer))


        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("phuong_ve", GetType(Integer))

        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("phuong_chinh", GetType(Integer))

        'geometry
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("lx", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("ly", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("lx1", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("ly1", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("h", GetType(Integer))


        'pile geometry 
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("pile_shape", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("pile_size", GetType(Integer))

        'section
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_x_section", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_lap_at_bottom", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("lap_lenght", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("ht", GetType(Integer))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("el", GetType(Decimal))


        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_left", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_right", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_up", GetType(Boolean))
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("is_have_beam_down", GetType(Boolean))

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
        ' DefaultValue is set on the DataColumn that Add returns, so the 0 applies only to
        ' beam_hd; beam_xd and beam_bd beside it still start as DBNull.
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("beam_hd", GetType(Integer)).DefaultValue = 0


        ' Each new pile cap row starts with h_cocot 1200, slck_dai_mong 1, tCaoDoNen -50 and
        ' tCaoDoTN -600; the D suffix makes the literals Decimal to match the column type.
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("h_cocot", GetType(Integer)).DefaultValue = 1200
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("slck_dai_mong", GetType(Integer)).DefaultValue = 1
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("tCaoDoNen", GetType(Decimal)).DefaultValue = -50D
        molSYS_VAR2.Data_Pilecap_Table.Columns.Add("tCaoDoTN", GetType(Decimal)).DefaultValue = -600D

        '------------------------------------------------------------------
        'Pile
        molSYS_VAR2.Data_Pile_Table = New DataTable("pile")
        molSYS_VAR2.Data_Pile_Table.Columns.Add("id", GetType(Integer))
        ' AutoIncrement with seed 1 and the default step of 1 numbers added rows 1, 2, 3 and so
        ' on. Because Data_Format builds a new table each time, numbering restarts at 1 on every
        ' command run.
        molSYS_VAR2.Data_Pile_Table.Columns("id").AutoIncrement = True
        molSYS_VAR2.Data_Pile_Table.Columns("id").AutoIncrementSeed = 1
        molSYS_VAR2.Data_Pile_Table.Columns.Add("x", GetType(Integer))
        molSYS_VAR2.Data_Pile_Table.Columns.Add("y", GetType(Integer))
        '------------------------------------------------------------------
        'Pile Rebar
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
        ' As in the pile cap table, only sht4, bend_lenght and basement_floor_thick get a default
        ' of 0; every other rebar column starts as DBNull.
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("sht4", GetType(Integer)).DefaultValue = 0


        molSYS_VAR2.Data_Rebar_Table.Columns.Add("bend_lenght", GetType(Integer)).DefaultValue = 0
        molSYS_VAR2.Data_Rebar_Table.Columns.Add("basement_floor_thick", GetType(Integer)).DefaultValue = 0

        '------------------------------------------------------------------
        'Column
        molSYS_VAR2.Data_Column_Table = New DataTable("column")

        molSYS_VAR2.Data_Column_Table.Columns.Add("id", GetType(Integer))
        ' Numbered the same way as the pile table but independently of it, so a pile row and a
        ' column row can carry the same id value.
        molSYS_VAR2.Data_Column_Table.Columns("id").AutoIncrement = True
        molSYS_VAR2.Data_Column_Table.Columns("id").AutoIncrementSeed = 1

        'section
        molSYS_VAR2.Data_Column_Table.Columns.Add("shape", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("cx", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("cy", GetType(Integer))

        'geometry
        molSYS_VAR2.Data_Column_Table.Columns.Add("x", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("y", GetType(Integer))

        molSYS_VAR2.Data_Column_Table.Columns.Add("ncx", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("ncy", GetType(Integer))

        molSYS_VAR2.Data_Column_Table.Columns.Add("is_single", GetType(Boolean))

        'bar
        molSYS_VAR2.Data_Column_Table.Columns.Add("f1", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("sh1", GetType(Integer))

        molSYS_VAR2.Data_Column_Table.Columns.Add("f2", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("sh2", GetType(Integer))

        molSYS_VAR2.Data_Column_Table.Columns.Add("f3", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("a3", GetType(Integer))
        molSYS_VAR2.Data_Column_Table.Columns.Add("sh3", GetType(Integer))

        '------------------------------------------------------------------

        molFile2.Default_Data()

    End Sub

    ''' <summary>
    ''' Registers Ve_Mong_Coc with AutoCAD under the command name VMC_SXCAD.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("VMC_SXCAD")>
    Public Sub Ve_Mong_Coc()

        ' Runs before File_Open_Temp. After this call, any table reference taken earlier points to
        ' a table that is no longer the one held in molSYS_VAR2.
        Data_Format()

        molFile2.File_Open_Temp()


        ' The editor is captured here and used only after the modal dialog closes, to print the
        ' closing message.
        Dim SxCAD_ED1 As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        'set flag load file data done
        molSYS_VAR2.SYS_Load_File_Status2 = True

        ' frmMain1c is the single module-level instance, so values set here overwrite whatever the
        ' previous run left on the form.
        With frmMain1c

            ' Clearing first keeps the two section-type entries from being added again each time
            ' the command runs on the same form instance.
            .cboPILE_Section_Type.Items.Clear()
            .cboPILE_Section_Type.Items.Add("Cọc vuông")
            .cboPILE_Section_Type.Items.Add("Cọc tròn")

            'init rebar default value for form 
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fxb, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fyb, 22)

            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fxt, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fyt, 22)

            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Fm, 12)
            molFunc2.Form_Select_Combo_by_Item(.cboBAR_Ft, 12)

            molFunc2.Form_Select_Combo_by_Item(.cboCOL_Fi1, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboCOL_Fi2, 22)
            molFunc2.Form_Select_Combo_by_Item(.cboCOL_Fi3, 6)

            ' Only Autodesk.AutoCAD.Runtime.Exception is caught and ignored, so the dialog still
            ' opens after such a failure; any other exception type ends the command here.
            Try
                Call molFunc2.Update_Value()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End With

        ' The flag is True only while the form is being prepared above, and it is back to False
        ' before the user can interact with the dialog.
        molSYS_VAR2.SYS_Load_File_Status2 = False

        'MAIN: Ve_Mong_Coc
        Dim myreturn1 As DialogResult = frmMain1c.ShowDialog

        ' ShowDialog blocks until the form closes, so this message is written only afterwards,
        ' whatever the dialog result. The leading vbLf puts it on a new line.
        SxCAD_ED1.WriteMessage(vbLf & molSYS_VAR2.SYS_SAY_HELLO2)

    End Sub




End Class

#Disable Warning IDE1006 ' Naming Styles
''' <summary>
''' Both forms are created when the module is first used and are then reused by every command run,
''' keeping their control values between invocations.
''' </summary>
Module molSYS_VAR21
    Public frmMain1c As frmMainPFD = New frmMainPFD()
    Public frmQuick_Setting1 As frmQuick_PFD = New frmQuick_PFD()
End Module
#Enable Warning IDE1006 ' Naming Styles
