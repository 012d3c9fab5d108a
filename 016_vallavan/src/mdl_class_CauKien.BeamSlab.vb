' Computes quantities for beams, slabs and stairs from dimensions held in public fields. Each
' quantity has a surface term (length times width plus twice height), a volume term (the product
' of all dimensions) and a steel figure. The steel figure is either computed by the module's
' TrongLuong_Thep* helpers or supplied by the caller. Every numeric result has a String twin that
' writes out the same arithmetic with the actual numbers, so the two must be changed together.
' Callers set the inputs, call one KL_ method and then read the result fields, because the methods
' return no value. Thang_Bo only stores its inputs, scaled by 0.001.
Imports System.Data.OleDb
Imports sxCAD_NET10.mdlCADShortNet10
Imports ExcelDataReader
Imports Microsoft.Office.Interop.Excel
Partial Public Module mdl_class_CauKien
    Partial Public Class dam


        ''' <summary>
        ''' Combined takeoff for the X and Y beam groups, minus the overlap with columns. The
        ''' surface, volume and formula fields are always overwritten. Only the steel pair depends
        ''' on LuaChon.
        ''' </summary>
        Public Function KL_DamXY(ByVal LuaChon As Integer, ByVal Trong_luong As Decimal, ByVal Ham_luong As Decimal)
            Dim THEP_Damx1 As Decimal = mdl_class_CauKien.TrongLuong_ThepChinh(Me.sl_damX, Me.L_dam_x, Me.SL_Fa_X, Me.Phi_Fa_X)
            ' The stirrup helper gets H_dam_x_thep, not the H_dam_x used for surface and volume,
            ' so the steel height can differ from the concrete height.
            Dim THEP_Damx2 As Decimal = mdl_class_CauKien.TrongLuong_ThepDai(Me.sl_damX, Me.L_dam_x, Me.B_dam_x, Me.H_dam_x_thep, Me.phi_Fa_X1, Me.a_Fa_X1)
            Dim THEP_Damy1 As Decimal = mdl_class_CauKien.TrongLuong_ThepChinh(Me.sl_dam_y, Me.L_dam_y, Me.SL_Fa_y, Me.Phi_Fa_y)
            Dim THEP_Damy2 As Decimal = mdl_class_CauKien.TrongLuong_ThepDai(Me.sl_dam_y, Me.L_dam_y, Me.B_dam_y, Me.H_dam_y_thep, Me.phi_Fa_y1, Me.a_Fa_y1)

            ' Worked example: X beams 2*4*(0.2+2*0.4)=8 and Y beams 1*5*(0.2+2*0.5)=6. The column
            ' term with 4 columns of 0.3x0.3 is 4*(0.5*2*(0.3+0.3))=2.4, giving 8+6-2.4=11.6. The
            ' column term uses H_dam_y for every column, whichever beam direction it meets.
            Me.VK_damX = Me.sl_damX * Me.L_dam_x * (Me.B_dam_x + 2 * Me.H_dam_x) + Me.sl_dam_y * Me.L_dam_y * (Me.B_dam_y + 2 * Me.H_dam_y) - Me.Soluong_cot * (Me.H_dam_y * 2 * (Me.X_cot + Me.Y_cot))
            ' Same layout as the surface line. With the figures above, 2*4*0.2*0.4=0.64, plus
            ' 1*5*0.2*0.5=0.5, minus 4*0.5*0.3*0.3=0.18, gives 0.96.
            Me.BT_damX = Me.sl_damX * Me.L_dam_x * Me.B_dam_x * Me.H_dam_x + Me.sl_dam_y * Me.L_dam_y * Me.B_dam_y * Me.H_dam_y - Me.Soluong_cot * Me.H_dam_y * Me.X_cot * Me.Y_cot
            ' The & operator formats each Decimal with the current culture, so the decimal
            ' separator in this text follows system settings. The text must keep the exact operand
            ' order of the numeric line above.
            Me.VK_damXs = Me.sl_damX & "*" & Me.L_dam_x & "*" & "(" & Me.B_dam_x & "+" & 2 & "*" & Me.H_dam_x & ")+" & Me.sl_dam_y & "*" & Me.L_dam_y & "*" & "(" & Me.B_dam_y & "+" & 2 & "*" & Me.H_dam_y & ")-" & Me.Soluong_cot & "*" & "(" & Me.H_dam_y & "*" & 2 & "*" & "(" & Me.X_cot & "+" & Me.Y_cot & "))"
            Me.BT_damXs = "((" & Me.sl_damX & "*" & Me.L_dam_x & "*" & Me.B_dam_x & "*" & Me.H_dam_x & ")+" & "(" & Me.sl_dam_y & "*" & Me.L_dam_y & "*" & Me.B_dam_y & "*" & Me.H_dam_y & "))-" & "(" & Me.Soluong_cot & "*" & Me.H_dam_y & "*" & Me.X_cot & "*" & Me.Y_cot & ")"

            ' With 1 the computed main-bar and stirrup weights are summed. With 2 or 3 the
            ' caller's value is stored unchanged. Any other value leaves THEP_damX and THEP_damXs
            ' holding whatever an earlier call stored, while all other fields are refreshed.
            If LuaChon = 1 Then

                Me.THEP_damX = THEP_Damx1 + THEP_Damx2 + THEP_Damy1 + THEP_Damy2
                Me.THEP_damXs = "Thép chính, thép đai: " & THEP_Damx1 & "+" & THEP_Damx2 & "+" & THEP_Damy1 & "+" & THEP_Damy2
            ElseIf LuaChon = 2 Then
                Me.THEP_damX = Trong_luong
                Me.THEP_damXs = "Thép chính, thép đai: " & Trong_luong
            ElseIf LuaChon = 3 Then
                Me.THEP_damX = Ham_luong
                Me.THEP_damXs = "Thép chính, thép đai: " & Ham_luong
            End If

        End Function
        ''' <summary>
        ''' X-direction-only version that always uses the helper-computed steel, with no Y beams and
        ''' no column deduction.
        ''' </summary>
        Public Sub KL_DamX()
            Dim THEP_Damx1 As Decimal = mdl_class_CauKien.TrongLuong_ThepChinh(Me.sl_damX, Me.L_dam_x, Me.SL_Fa_X, Me.Phi_Fa_X)
            Dim THEP_Damx2 As Decimal = mdl_class_CauKien.TrongLuong_ThepDai(Me.sl_damX, Me.L_dam_x, Me.B_dam_x, Me.H_dam_x_thep, Me.phi_Fa_X1, Me.a_Fa_X1)
            Me.VK_damX = Me.sl_damX * Me.L_dam_x * (Me.B_dam_x + 2 * Me.H_dam_x)
            Me.THEP_damX = THEP_Damx1 + THEP_Damx2
            Me.BT_damX = Me.sl_damX * Me.L_dam_x * Me.B_dam_x * Me.H_dam_x
            Me.VK_damXs = Me.sl_damX & "*" & Me.L_dam_x & "*" & "(" & Me.B_dam_x & "+" & 2 & "*" & Me.H_dam_x & ")"
            Me.THEP_damXs = "Thép chính, thép đai: " & THEP_Damx1 & "+" & THEP_Damx2
            Me.BT_damXs = "(" & Me.sl_damX & "*" & Me.L_dam_x & "*" & Me.B_dam_x & "*" & Me.H_dam_x & ")"

        End Sub
        ''' <summary>
        ''' Same X-only quantities as the parameterless overload, plus the LuaChon choice for steel.
        ''' The helpers still run when LuaChon is 2 or 3, and their results are then discarded.
        ''' </summary>
        Public Function KL_DamX(ByVal LuaChon As Integer, ByVal Trong_luong As Decimal, ByVal Ham_luong As Decimal)
            Dim THEP_Damx1 As Decimal = mdl_class_CauKien.TrongLuong_ThepChinh(Me.sl_damX, Me.L_dam_x, Me.SL_Fa_X, Me.Phi_Fa_X)
            Dim THEP_Damx2 As Decimal = mdl_class_CauKien.TrongLuong_ThepDai(Me.sl_damX, Me.L_dam_x, Me.B_dam_x, Me.H_dam_x_thep, Me.phi_Fa_X1, Me.a_Fa_X1)
            Me.VK_damX = Me.sl_damX * Me.L_dam_x * (Me.B_dam_x + 2 * Me.H_dam_x)
            Me.BT_damX = Me.sl_damX * Me.L_dam_x * Me.B_dam_x * Me.H_dam_x
            Me.VK_damXs = Me.sl_damX & "*" & Me.L_dam_x & "*" & "(" & Me.B_dam_x & "+" & 2 & "*" & Me.H_dam_x & ")"
            Me.BT_damXs = "(" & Me.sl_damX & "*" & Me.L_dam_x & "*" & Me.B_dam_x & "*" & Me.H_dam_x & ")"

            ' Values outside 1–3 leave the previous steel result in place.
            If LuaChon = 1 Then
                Me.THEP_damX = THEP_Damx1 + THEP_Damx2
                Me.THEP_damXs = "Thép chính, thép đai: " & THEP_Damx1 & "+" & THEP_Damx2
            ElseIf LuaChon = 2 Then
                Me.THEP_damX = Trong_luong
                Me.THEP_damXs = "Thép chính, thép đai: " & Trong_luong
            ElseIf LuaChon = 3 Then
                Me.THEP_damX = Ham_luong
                Me.THEP_damXs = "Thép chính, thép đai: " & Ham_luong
            End If


        End Function
    End Class

    ''' <summary>
    ''' Slab takeoff. The column and beam fields exist only to subtract their plan footprints from
    ''' the slab surface.
    ''' </summary>
    Public Class san


        Public Ten_San As String
        Public Soluong_san As Decimal
        Public Lx_san As Decimal
        Public Ly_san As Decimal
        Public H_san As Decimal
        Public phi_Fa_sanX As Decimal
        Public phi_Fa_sanY As Decimal
        Public a_Fa_sanX As Decimal
        Public a_Fa_sanY As Decimal


        ''' <summary>
        ''' Column count and plan dimensions, used in the subtraction Soluong_cot*X_cot*Y_cot.
        ''' </summary>
        Public Soluong_cot As Decimal
        Public X_cot As Decimal
        Public Y_cot As Decimal

        ''' <summary>
        ''' Beam count, length and width only; beam height plays no part in the slab figures.
        ''' </summary>
        Public sl_damX As Decimal
        Public L_dam_x As Decimal
        Public B_dam_x As Decimal

        Public sl_dam_y As Decimal
        Public L_dam_y As Decimal
        Public B_dam_y As Decimal

        ''' <summary>
        ''' Result fields stay zero or Nothing until a KL_SAN method runs.
        ''' </summary>
        Public VK_San As Decimal
        Public VK_Sanfull As Decimal
        Public THEP_San As Decimal
        Public BT_San As Decimal
        Public Tong_dien_tich_San As Decimal

        Public VK_Sans As String
        Public VK_Sanfulls As String
        Public THEP_Sans As String
        Public BT_Sans As String


        ''' <summary>
        ''' Copies every argument as given, with no unit scaling, so all dimensions must already
        ''' share one unit.
        ''' </summary>
        Public Sub New(ByVal Ten_San_ As String, ByVal Soluong_san_ As Decimal, ByVal Lx_san_ As Decimal, ByVal Ly_san_ As Decimal, ByVal H_san_ As Decimal, ByVal phi_Fa_sanX_ As Decimal, ByVal phi_Fa_sanY_ As Decimal, ByVal a_Fa_sanX_ As Decimal, ByVal a_Fa_sanY_ As Decimal, ByVal Soluong_cot_ As Decimal, ByVal X_cot_ As Decimal, ByVal Y_cot_ As Decimal, ByVal sl_damX_ As Decimal, ByVal L_dam_x_ As Decimal, ByVal B_dam_x_ As Decimal, ByVal sl_damy_ As Decimal, ByVal L_dam_y_ As Decimal, ByVal B_dam_y_ As Decimal)
            Me.Ten_San = Ten_San_
            Me.Soluong_san = Soluong_san_
            Me.Lx_san = Lx_san_
            Me.Ly_san = Ly_san_
            Me.H_san = H_san_
            Me.phi_Fa_sanX = phi_Fa_sanX_
            Me.phi_Fa_sanY = phi_Fa_sanY_
            Me.a_Fa_sanX = a_Fa_sanX_
            Me.a_Fa_sanY = a_Fa_sanY_
            Me.Soluong_cot = Soluong_cot_
            Me.X_cot = X_cot_
            Me.Y_cot = Y_cot_
            Me.sl_damX = sl_damX_
            Me.L_dam_x = L_dam_x_
            Me.B_dam_x = B_dam_x_
            Me.sl_dam_y = sl_damy_
            Me.L_dam_y = L_dam_y_
            Me.B_dam_y = B_dam_y_

        End Sub
        ''' <summary>
        ''' Fills every slab result using steel variant 1 of TrongLuong_ThepSan.
        ''' </summary>
        Public Sub KL_SAN1()
            ' The trailing 1 is the only input that differs from KL_SAN2, which passes 2.
            Dim THEP As Decimal = mdl_class_CauKien.TrongLuong_ThepSan(Me.Soluong_san, Me.Lx_san, Me.Ly_san, Me.phi_Fa_sanX, Me.phi_Fa_sanY, Me.a_Fa_sanX, Me.a_Fa_sanY, 1)
            ' Top area plus the four edge strips, minus column and beam footprints, all times the
            ' slab count. Example with one 4x5 slab, thickness 0.1, four 0.3x0.3 columns, two
            ' 4x0.2 X beams and two 5x0.2 Y beams: 20+1.8-0.36-1.6-2.0=17.84.
            Me.VK_San = Me.Soluong_san * (Me.Lx_san * Me.Ly_san + 2 * Me.H_san * (Me.Lx_san + Me.Ly_san) - Me.Soluong_cot * Me.X_cot * Me.Y_cot - Me.sl_damX * Me.L_dam_x * Me.B_dam_x - Me.sl_dam_y * Me.L_dam_y * Me.B_dam_y)
            ' Gross plan area, with no edges and no deductions.
            Me.VK_Sanfull = Me.Soluong_san * Me.Lx_san * Me.Ly_san
            Me.THEP_San = THEP
            ' Full slab volume; unlike the surface, nothing is subtracted for columns or beams.
            Me.BT_San = Me.Soluong_san * Me.Lx_san * Me.Ly_san * Me.H_san
            ' Adding 0 has no effect, so this always equals VK_Sanfull.
            Me.Tong_dien_tich_San = (Me.Soluong_san + 0) * (Me.Lx_san * Me.Ly_san)
            ' Beam terms read L_dam_x, B_dam_x and the others without Me. They are the same
            ' fields, so the text matches the numeric line above.
            Me.VK_Sans = Me.Soluong_san & "*(" & Me.Lx_san & "*" & Me.Ly_san & "+" & 2 & "*" & Me.H_san & "*" & "(" & Me.Lx_san & "+" & Me.Ly_san & ")" & "-" & Me.Soluong_cot & "*" & Me.X_cot & "*" & Me.Y_cot & "-" & Me.sl_damX & "*" & L_dam_x & "*" & B_dam_x & "-" & Me.sl_dam_y & "*" & L_dam_y & "*" & B_dam_y & ")"
            Me.VK_Sanfulls = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san
            Me.THEP_Sans = "Thép sàn: " & THEP
            Me.BT_Sans = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san & "*" & Me.H_san
        End Sub
        ''' <summary>
        ''' Variant-1 slab takeoff where LuaChon selects the computed steel (1), Trong_luong (2) or
        ''' Ham_luong (3). Other values keep the earlier steel result.
        ''' </summary>
        Public Function KL_SAN1(ByVal LuaChon As Integer, ByVal Trong_luong As Decimal, ByVal Ham_luong As Decimal)
            Dim THEP As Decimal = mdl_class_CauKien.TrongLuong_ThepSan(Me.Soluong_san, Me.Lx_san, Me.Ly_san, Me.phi_Fa_sanX, Me.phi_Fa_sanY, Me.a_Fa_sanX, Me.a_Fa_sanY, 1)
            Me.VK_San = Me.Soluong_san * (Me.Lx_san * Me.Ly_san + 2 * Me.H_san * (Me.Lx_san + Me.Ly_san) - Me.Soluong_cot * Me.X_cot * Me.Y_cot - Me.sl_damX * Me.L_dam_x * Me.B_dam_x - Me.sl_dam_y * Me.L_dam_y * Me.B_dam_y)
            Me.VK_Sanfull = Me.Soluong_san * Me.Lx_san * Me.Ly_san
            Me.BT_San = Me.Soluong_san * Me.Lx_san * Me.Ly_san * Me.H_san
            Me.Tong_dien_tich_San = (Me.Soluong_san + 0) * (Me.Lx_san * Me.Ly_san)
            Me.VK_Sans = Me.Soluong_san & "*(" & Me.Lx_san & "*" & Me.Ly_san & "+" & 2 & "*" & Me.H_san & "*" & "(" & Me.Lx_san & "+" & Me.Ly_san & ")" & "-" & Me.Soluong_cot & "*" & Me.X_cot & "*" & Me.Y_cot & "-" & Me.sl_damX & "*" & L_dam_x & "*" & B_dam_x & "-" & Me.sl_dam_y & "*" & L_dam_y & "*" & B_dam_y & ")"
            Me.VK_Sanfulls = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san
            Me.BT_Sans = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san & "*" & Me.H_san

            If LuaChon = 1 Then
                Me.THEP_San = THEP
                Me.THEP_Sans = "Thép sàn: " & THEP
            ElseIf LuaChon = 2 Then
                Me.THEP_San = Trong_luong
                Me.THEP_Sans = "Thép sàn: " & Trong_luong
            ElseIf LuaChon = 3 Then
                Me.THEP_San = Ham_luong
                Me.THEP_Sans = "Thép sàn: " & Ham_luong
            End If


        End Function
        ''' <summary>
        ''' Same as KL_SAN1 except that steel variant 2 is requested from TrongLuong_ThepSan.
        ''' </summary>
        Public Sub KL_SAN2()
            Dim THEP As Decimal = mdl_class_CauKien.TrongLuong_ThepSan(Me.Soluong_san, Me.Lx_san, Me.Ly_san, Me.phi_Fa_sanX, Me.phi_Fa_sanY, Me.a_Fa_sanX, Me.a_Fa_sanY, 2)
            Me.VK_San = Me.Soluong_san * (Me.Lx_san * Me.Ly_san + 2 * Me.H_san * (Me.Lx_san + Me.Ly_san) - Me.Soluong_cot * Me.X_cot * Me.Y_cot - Me.sl_damX * Me.L_dam_x * Me.B_dam_x - Me.sl_dam_y * Me.L_dam_y * Me.B_dam_y)
            Me.VK_Sanfull = Me.Soluong_san * Me.Lx_san * Me.Ly_san
            Me.THEP_San = THEP
            Me.BT_San = Me.Soluong_san * Me.Lx_san * Me.Ly_san * Me.H_san
            Me.Tong_dien_tich_San = (Me.Soluong_san + 0) * (Me.Lx_san * Me.Ly_san)
            Me.VK_Sans = Me.Soluong_san & "*(" & Me.Lx_san & "*" & Me.Ly_san & "+" & 2 & "*" & Me.H_san & "*" & "(" & Me.Lx_san & "+" & Me.Ly_san & ")" & "-" & Me.Soluong_cot & "*" & Me.X_cot & "*" & Me.Y_cot & "-" & Me.sl_damX & "*" & L_dam_x & "*" & B_dam_x & "-" & Me.sl_dam_y & "*" & L_dam_y & "*" & B_dam_y & ")"
            Me.VK_Sanfulls = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san
            Me.THEP_Sans = "Thép sàn: " & THEP
            Me.BT_Sans = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san & "*" & Me.H_san
        End Sub
        ''' <summary>
        ''' Variant-2 counterpart of the LuaChon overload of KL_SAN1. Assignments run in a slightly
        ''' different order, but each result depends only on the inputs, so the outcome is the same.
        ''' </summary>
        Public Function KL_SAN2(ByVal LuaChon As Integer, ByVal Trong_luong As Decimal, ByVal Ham_luong As Decimal)
            Dim THEP As Decimal = mdl_class_CauKien.TrongLuong_ThepSan(Me.Soluong_san, Me.Lx_san, Me.Ly_san, Me.phi_Fa_sanX, Me.phi_Fa_sanY, Me.a_Fa_sanX, Me.a_Fa_sanY, 2)
            Me.VK_San = Me.Soluong_san * (Me.Lx_san * Me.Ly_san + 2 * Me.H_san * (Me.Lx_san + Me.Ly_san) - Me.Soluong_cot * Me.X_cot * Me.Y_cot - Me.sl_damX * Me.L_dam_x * Me.B_dam_x - Me.sl_dam_y * Me.L_dam_y * Me.B_dam_y)
            Me.VK_Sanfull = Me.Soluong_san * Me.Lx_san * Me.Ly_san
            Me.Tong_dien_tich_San = (Me.Soluong_san + 0) * (Me.Lx_san * Me.Ly_san)
            Me.BT_San = Me.Soluong_san * Me.Lx_san * Me.Ly_san * Me.H_san
            Me.VK_Sans = Me.Soluong_san & "*(" & Me.Lx_san & "*" & Me.Ly_san & "+" & 2 & "*" & Me.H_san & "*" & "(" & Me.Lx_san & "+" & Me.Ly_san & ")" & "-" & Me.Soluong_cot & "*" & Me.X_cot & "*" & Me.Y_cot & "-" & Me.sl_damX & "*" & L_dam_x & "*" & B_dam_x & "-" & Me.sl_dam_y & "*" & L_dam_y & "*" & B_dam_y & ")"
            Me.VK_Sanfulls = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san
            Me.BT_Sans = Me.Soluong_san & "*" & Me.Lx_san & "*" & Me.Ly_san & "*" & Me.H_san
            ' Steel is chosen last, after all surface, volume and formula fields are set.
            If LuaChon = 1 Then
                Me.THEP_San = THEP
                Me.THEP_Sans = "Thép sàn: " & THEP
            ElseIf LuaChon = 2 Then
                Me.THEP_San = Trong_luong
                Me.THEP_Sans = "Thép sàn: " & Trong_luong
            ElseIf LuaChon = 3 Then
                Me.THEP_San = Ham_luong
                Me.THEP_Sans = "Thép sàn: " & Ham_luong
            End If

        End Function

    End Class

    Partial Public Class Thang_Bo
        ''' <summary>
        ''' Inputs are Double, while the result fields below are Decimal, so moving values between
        ''' them converts type.
        ''' </summary>
        Public Ten_thang As String
        Public sl_thang As Double
        Public L2 As Double
        Public L22 As Double
        Public L3 As Double

        Public B1 As Double
        Public B2 As Double
        Public B3 As Double

        Public H1 As Double
        Public H2 As Double
        Public H3 As Double
        Public Hb As Double

        ''' <summary>
        ''' Stored exactly as passed, without the 0.001 scaling applied to the dimensions.
        ''' </summary>
        Public thep As Double

        ''' <summary>
        ''' Three result groups numbered 1, 2 and 4, each with a Decimal value and a String formula
        ''' twin.
        ''' </summary>
        Public VK1 As Decimal
        Public thep1 As Decimal
        Public BT1 As Decimal

        Public VK2 As Decimal
        Public thep2 As Decimal
        Public BT2 As Decimal

        Public VK4 As Decimal
        Public thep4 As Decimal
        Public BT4 As Decimal

        Public VK1s As String
        Public thep1s As String
        Public BT1s As String

        Public VK2s As String
        Public thep2s As String
        Public BT2s As String

        Public VK4s As String
        Public thep4s As String
        Public BT4s As String

        ''' <summary>
        ''' Takes Decimal arguments but stores Double fields. Multiplying by the Double literal
        ''' 0.001 yields a Double, so each length, width and height is divided by 1000. For example,
        ''' L2_=1500 becomes L2=1.5. The count and thep are not scaled.
        ''' </summary>
        Public Sub New(ByVal ten_ As String, ByVal sl_ As Decimal, ByVal L2_ As Decimal, ByVal L22_ As Decimal, ByVal L3_ As Decimal, ByVal B1_ As Decimal, ByVal B2_ As Decimal, ByVal B3_ As Decimal, ByVal H1_ As Decimal, ByVal H2_ As Decimal, ByVal H3_ As Decimal, ByVal Hb_ As Decimal, ByVal thep_ As Decimal)
            Me.Ten_thang = ten_
            Me.sl_thang = sl_
            Me.L2 = L2_ * 0.001
            Me.L22 = L22_ * 0.001
            Me.L3 = L3_ * 0.001
            Me.B1 = B1_ * 0.001
            Me.B2 = B2_ * 0.001
            Me.B3 = B3_ * 0.001

            Me.H1 = H1_ * 0.001
            Me.H2 = H2_ * 0.001
            Me.H3 = H3_ * 0.001
            Me.Hb = Hb_ * 0.001

            Me.thep = thep_

        End Sub
    End Class
End Module
