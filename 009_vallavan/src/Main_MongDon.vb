' Counts the footing types among the Line objects the user selects in AutoCAD, then works out
' steel weights, concrete volumes and side areas for each type and hands them to EX_DT_MDON. In
' the first phase, a read transaction loads 22 extended-data parameters from each selected Line.
' Lines whose parameters all match are merged into one slot of Thong_Ke_List, which keeps a count
' and the first line's start point; Thong_Ke_Num holds the number of slots in use. The second
' phase runs only after that tally is finished. It reads three settings from the current user's
' registry key and writes one row per type, each 2500 units further along X from the picked point.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Partial Public Class Main_MongDon
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Quantities are built per group, not per line, so every figure below is multiplied by the
    ''' group's count rather than repeated for each line.
    ''' </summary>
    Public Shared Sub xuat_tien_luong_mong_don()
        ' Registry location of the three per-user settings read inside the output loop; a missing
        ' value there reads back as zero.
        Dim str_Key As String = "HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don"
        ' From here on, any runtime error moves execution to the next statement instead of ending
        ' the command, so one bad entity or setting does not stop the run.
        On Error Resume Next
        Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim Sel As PromptSelectionResult = Ed.GetSelection
        ' Only Cancel ends the command here; OK and the other statuses go on to the
        ' empty-selection check below.
        If Sel.Status = PromptStatus.OK Then
        ElseIf Sel.Status = PromptStatus.Cancel Then
            Exit Sub
        End If
        Dim S As SelectionSet : S = Sel.Value
        ' Leaving here happens before the tally is reset, so an empty selection leaves the
        ' previous run's slots and count as they were.
        If S.Count = 0 Then
            Exit Sub
        End If
        ' Restarts the tally; new groups are written from slot 1 upward, overwriting whatever an
        ' earlier run left in those slots.
        Thong_Ke_Num = 0
        Dim mdb As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' The transaction is only used for reading here: objects are opened ForRead and no change
        ' is made to the drawing.
        Using mT As Transaction = mdb.TransactionManager.StartTransaction
            For Each ObjID As SelectedObject In S
                ' Each selected object is opened as an Entity so that its runtime type can be
                ' tested before it is treated as a line.
                Dim obj As Entity = mT.GetObject(ObjID.ObjectId, OpenMode.ForRead)
                ' The test compares the exact runtime type name, so only plain Line entities are
                ' counted; polylines, arcs and other objects are skipped.
                If obj.GetType.Name = "Line" Then
                    Dim ln As Line = obj
                    Dim Pt_Start As Point3d = ln.StartPoint
                    Dim Lx As Decimal : Lx = 0
                    Dim Ly As Decimal : Ly = 0
                    Dim Xcc As Decimal : Xcc = 0
                    Dim Ycc As Decimal : Ycc = 0
                    Dim BTL As Decimal : BTL = 0
                    Dim HDM As Decimal : HDM = 0
                    Dim HCM As Decimal : HCM = 0
                    Dim Hcom As Decimal : Hcom = 0
                    Dim Hg As Decimal : Hg = 0
                    Dim Xcot As Decimal : Xcot = 0
                    Dim Ycot As Decimal : Ycot = 0
                    Dim X1 As Decimal : X1 = 0
                    Dim Y1 As Decimal : Y1 = 0
                    Dim FaX As Decimal : FaX = 0
                    Dim FaY As Decimal : FaY = 0
                    Dim A_Fa_X As Decimal : A_Fa_X = 0
                    Dim A_Fa_Y As Decimal : A_Fa_Y = 0
                    Dim SL_FA_X_CC As Decimal : SL_FA_X_CC = 0
                    Dim SL_FA_Y_CC As Decimal : SL_FA_Y_CC = 0
                    Dim FA_CC As Decimal : FA_CC = 0
                    Dim FA_DAI_CC As Decimal : FA_DAI_CC = 0
                    Dim A_FA_DAI_CC As Decimal : A_FA_DAI_CC = 0
                    ' The same line is opened again as a DBObject only to read its extended data;
                    ' every parameter below comes from this one object.
                    Dim DBObject_1 As DBObject = mT.GetObject(ln.ObjectId, OpenMode.ForRead)
                    ' Each parameter sits under its own registered application name as a 1040
                    ' (real) or 1070 (16-bit integer) value. If an entry holds several, the last
                    ' one wins; a missing entry leaves the parameter at zero.
                    Dim xData_01 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App01)
                    If Not xData_01 Is Nothing Then
                        For Each TV As TypedValue In xData_01
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                ' TypedValue.Value is an Object; the implicit conversion turns
                                ' both the 16-bit and the real form into Decimal.
                                Lx = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_02 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App02)
                    If Not xData_02 Is Nothing Then
                        For Each TV As TypedValue In xData_02
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Ly = (TV.Value)
                            End If
                        Next
                    End If


                    Dim xData_1 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App1)
                    If Not xData_1 Is Nothing Then
                        For Each TV As TypedValue In xData_1
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Xcc = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_2 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App2)
                    If Not xData_2 Is Nothing Then
                        For Each TV As TypedValue In xData_2
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Ycc = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_3 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App3)
                    If Not xData_3 Is Nothing Then
                        For Each TV As TypedValue In xData_3
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                BTL = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_4 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App4)
                    If Not xData_4 Is Nothing Then
                        For Each TV As TypedValue In xData_4
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                HDM = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_5 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App5)
                    If Not xData_5 Is Nothing Then
                        For Each TV As TypedValue In xData_5
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                HCM = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_6 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App6)
                    If Not xData_6 Is Nothing Then
                        For Each TV As TypedValue In xData_6
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Hcom = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_7 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App7)
                    If Not xData_7 Is Nothing Then
                        For Each TV As TypedValue In xData_7
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Hg = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_8 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App8)
                    If Not xData_8 Is Nothing Then
                        For Each TV As TypedValue In xData_8
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Xcot = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_9 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App9)
                    If Not xData_9 Is Nothing Then
                        For Each TV As TypedValue In xData_9
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Ycot = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_10 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App10)
                    If Not xData_10 Is Nothing Then
                        For Each TV As TypedValue In xData_10
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                X1 = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_11 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App11)
                    If Not xData_11 Is Nothing Then
                        For Each TV As TypedValue In xData_11
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                Y1 = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_12 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App12)
                    If Not xData_12 Is Nothing Then
                        For Each TV As TypedValue In xData_12
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                FaX = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_13 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App13)
                    If Not xData_13 Is Nothing Then
                        For Each TV As TypedValue In xData_13
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                FaY = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_14 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App14)
                    If Not xData_14 Is Nothing Then
                        For Each TV As TypedValue In xData_14
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                A_Fa_X = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_15 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App15)
                    If Not xData_15 Is Nothing Then
                        For Each TV As TypedValue In xData_15
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                A_Fa_Y = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_16 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App16)
                    If Not xData_16 Is Nothing Then
                        For Each TV As TypedValue In xData_16
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                SL_FA_X_CC = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_17 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App17)
                    If Not xData_17 Is Nothing Then
                        For Each TV As TypedValue In xData_17
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                SL_FA_Y_CC = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_18 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App18)
                    If Not xData_18 Is Nothing Then
                        For Each TV As TypedValue In xData_18
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                FA_CC = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_19 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App19)
                    If Not xData_19 Is Nothing Then
                        For Each TV As TypedValue In xData_19
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                FA_DAI_CC = (TV.Value)
                            End If
                        Next
                    End If
                    Dim xData_20 As ResultBuffer = DBObject_1.GetXDataForApplication(XData_App20)
                    If Not xData_20 Is Nothing Then
                        For Each TV As TypedValue In xData_20
                            If TV.TypeCode = 1070 Or TV.TypeCode = 1040 Then
                                A_FA_DAI_CC = (TV.Value)
                            End If
                        Next
                    End If

                    ' Set when this line joins an existing group, so that a new slot is only
                    ' opened when no match is found.
                    Dim co_Trung As Boolean = False
                    ' Scans the slots up to the current count and stops at the first one whose 22
                    ' parameters all equal this line's. The start point is not compared, so
                    ' identical footings drawn in different places fall into the same group.
                    For i As Decimal = 0 To Thong_Ke_Num
                        If Lx = Thong_Ke_List(i).Lx And Ly = Thong_Ke_List(i).Ly _
                                And Thong_Ke_List(i).Xcc = Xcc And Thong_Ke_List(i).Ycc = Ycc And Thong_Ke_List(i).BTL = BTL _
                                And Thong_Ke_List(i).HDM = HDM And Thong_Ke_List(i).HCM = HCM And Thong_Ke_List(i).Hcom = Hcom _
                                And Thong_Ke_List(i).Hg = Hg And Thong_Ke_List(i).Xcot = Xcot And Thong_Ke_List(i).Ycot = Ycot _
                                And Thong_Ke_List(i).X1 = X1 And Thong_Ke_List(i).Y1 = Y1 And Thong_Ke_List(i).FaX = FaX _
                                And Thong_Ke_List(i).FaY = FaY And Thong_Ke_List(i).A_Fa_X = A_Fa_X And Thong_Ke_List(i).A_Fa_Y = A_Fa_Y _
                                And Thong_Ke_List(i).SL_FA_X_CC = SL_FA_X_CC And Thong_Ke_List(i).SL_FA_Y_CC = SL_FA_Y_CC _
                                And Thong_Ke_List(i).FA_CC = FA_CC And Thong_Ke_List(i).FA_DAI_CC = FA_DAI_CC _
                                And Thong_Ke_List(i).A_FA_DAI_CC = A_FA_DAI_CC Then
                            ' A match only adds one to that group's count; its stored parameters
                            ' and start point stay as the first line left them.
                            Thong_Ke_List(i).SoLuong = Thong_Ke_List(i).SoLuong + 1

                            co_Trung = True
                            Exit For
                        End If
                    Next
                    ' No match, so the count moves up first and the new group goes into the next
                    ' free slot; slot numbers therefore run from 1 to Thong_Ke_Num.
                    If co_Trung = False Then
                        Thong_Ke_Num = Thong_Ke_Num + 1
                        Thong_Ke_List(Thong_Ke_Num).Lx = Lx
                        Thong_Ke_List(Thong_Ke_Num).Ly = Ly
                        Thong_Ke_List(Thong_Ke_Num).Xcc = Xcc
                        Thong_Ke_List(Thong_Ke_Num).Ycc = Ycc
                        Thong_Ke_List(Thong_Ke_Num).BTL = BTL
                        Thong_Ke_List(Thong_Ke_Num).HDM = HDM
                        Thong_Ke_List(Thong_Ke_Num).HCM = HCM
                        Thong_Ke_List(Thong_Ke_Num).Hcom = Hcom
                        Thong_Ke_List(Thong_Ke_Num).Hg = Hg
                        Thong_Ke_List(Thong_Ke_Num).Xcot = Xcot
                        Thong_Ke_List(Thong_Ke_Num).Ycot = Ycot
                        Thong_Ke_List(Thong_Ke_Num).X1 = X1
                        Thong_Ke_List(Thong_Ke_Num).Y1 = Y1
                        Thong_Ke_List(Thong_Ke_Num).FaX = FaX
                        Thong_Ke_List(Thong_Ke_Num).FaY = FaY
                        Thong_Ke_List(Thong_Ke_Num).A_Fa_X = A_Fa_X
                        Thong_Ke_List(Thong_Ke_Num).A_Fa_Y = A_Fa_Y
                        Thong_Ke_List(Thong_Ke_Num).SL_FA_X_CC = SL_FA_X_CC
                        Thong_Ke_List(Thong_Ke_Num).SL_FA_Y_CC = SL_FA_Y_CC
                        Thong_Ke_List(Thong_Ke_Num).FA_CC = FA_CC
                        Thong_Ke_List(Thong_Ke_Num).FA_DAI_CC = FA_DAI_CC
                        Thong_Ke_List(Thong_Ke_Num).A_FA_DAI_CC = A_FA_DAI_CC

                        ' The start point kept for a group is that of the first line found with
                        ' those parameters, which depends on the selection order.
                        Thong_Ke_List(Thong_Ke_Num).P1X = Pt_Start.X
                        Thong_Ke_List(Thong_Ke_Num).P1Y = Pt_Start.Y
                        Thong_Ke_List(Thong_Ke_Num).SoLuong = 1
                    End If
                End If
            Next
        End Using
        ' Every row written below is placed relative to pt, the point passed to this call along
        ' with the prompt text.
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")
        ' With no Line in the selection the count stays zero and nothing is written.
        If Thong_Ke_Num > 0 Then
            ' Slots are read in the order they were created, so group i gets the label number i
            ' and the ith position along X.
            For i As Decimal = 1 To Thong_Ke_Num 'Bắt đầu vẽ
                With Thong_Ke_List(i)
                    Dim Lx As Decimal = .Lx
                    Dim Ly As Decimal = .Ly
                    Dim Xcc As Decimal = .Xcc
                    Dim Ycc = .Ycc
                    Dim BTL = .BTL
                    Dim HDM = .HDM
                    Dim HCM = .HCM
                    Dim Hcom = .Hcom
                    Dim Hg = .Hg
                    Dim Xcot = .Xcot
                    Dim Ycot = .Ycot
                    Dim X1 = .X1
                    Dim Y1 = .Y1
                    Dim FaX = .FaX
                    Dim FaY = .FaY
                    Dim A_Fa_X = .A_Fa_X
                    Dim A_Fa_Y = .A_Fa_Y
                    Dim SL_FA_X_CC = .SL_FA_X_CC
                    Dim SL_FA_Y_CC = .SL_FA_Y_CC
                    Dim FA_CC = .FA_CC
                    Dim FA_DAI_CC = .FA_DAI_CC
                    Dim A_FA_DAI_CC = .A_FA_DAI_CC
                    ' kc_2_cot is the number of identical lines in the group; every length, volume
                    ' and area below is multiplied by it.
                    Dim kc_2_cot = .SoLuong
                    Dim Px = .P1X
                    Dim Py = .P1Y
                    On Error Resume Next
                    ' Each setting is read as Nothing when absent, and Nothing converts to a
                    ' Decimal zero, so a missing setting removes that allowance instead of
                    ' failing.
                    Dim Neo_thep_MD As Decimal = My.Computer.Registry.GetValue(str_Key, "Neo_thep_MD", Nothing)
                    Dim thep_chan_Cot_MD As Decimal = My.Computer.Registry.GetValue(str_Key, "thep_chan_Cot_MD", Nothing)
                    Dim baove_thep_MD As Decimal = My.Computer.Registry.GetValue(str_Key, "baove_thep_MD", Nothing)
                    ' Rows are spaced 2500 units apart along X: group 1 sits at pt.X, group 2 at
                    ' pt.X + 2500, group 3 at pt.X + 5000.
                    Dim p1_MD As Decimal = (i - 1) * 2500
                    ' The same constant is used for every bar weight below, as length × bar count
                    ' × this constant × diameter squared.
                    Dim Q_Thep As Decimal = 0.00000616537558266997D
                    Dim x_1c_Xq = Lx - 2 * baove_thep_MD
                    Dim d_20_Xx = FaX
                    Dim h_1_Xx = Lx - 2 * baove_thep_MD
                    ' Math.Round on a Decimal rounds halves to even, so a width of 1275 at spacing
                    ' 150 gives 8.5 and then 8 bars, not 9.
                    Dim n_20_Xx = Math.Round(Ly / FaY, 0)
                    ' Bars per footing times the group count gives the total number of bars in
                    ' this direction.
                    Dim Ld_20_Xx = n_20_Xx * kc_2_cot
                    Dim V_20_Xx = h_1_Xx * Ld_20_Xx
                    ' The ^ operator works in Double, so this product is Double and rounded to 2
                    ' places before going back to Decimal. Take Lx 2000, Ly 1500, FaY 150,
                    ' baove_thep_MD 50, FaX 12 and two footings: 20 bars of 1900 weigh 33.74.
                    Dim W_20_Xx As Decimal = Math.Round(V_20_Xx * Q_Thep * FaX ^ 2, 2)
                    Dim y_2c_Yq = Ly - 2 * baove_thep_MD
                    Dim d_20_Yy = A_Fa_X
                    Dim h_2_Yy = Ly - 2 * baove_thep_MD
                    ' In the other direction the length is Ly less twice baove_thep_MD, the count is Lx
                    ' over A_Fa_Y, and the diameter is A_Fa_X.
                    Dim n_20_Yy = Math.Round(Lx / A_Fa_Y, 0)
                    Dim Ld_20_Yy = n_20_Yy * kc_2_cot
                    Dim V_20_Yy = h_2_Yy * Ld_20_Yy
                    Dim W_20_Yy As Decimal = Math.Round(V_20_Yy * Q_Thep * A_Fa_X ^ 2, 2)
                    ' The height of these bars is the three layer heights plus an anchorage of
                    ' Neo_thep_MD times their diameter FA_CC, less one cover. With HDM 300, HCM
                    ' 200, Hcom 500, Neo_thep_MD 30, FA_CC 16 and cover 50, that gives 300 + 200 +
                    ' 500 + 480 − 50 = 1430.
                    Dim h_1_Md = HDM + HCM + Hcom + Neo_thep_MD * FA_CC - baove_thep_MD
                    Dim h_2_Md = FA_CC
                    ' thep_chan_Cot_MD is added to that height; with a setting of 200, the 1430
                    ' above becomes 1630.
                    Dim y_10_Md = h_1_Md + thep_chan_Cot_MD
                    ' The count per footing is the sum of the two directional counts. With 4 + 4
                    ' bars and two footings, 16 bars of 1630 give 26080, which weighs 41.16 at
                    ' diameter 16.
                    Dim L_20_Md = SL_FA_X_CC + SL_FA_Y_CC
                    Dim Ld_20_Md = L_20_Md * kc_2_cot
                    Dim V_20_Md = y_10_Md * Ld_20_Md
                    ' As with the other weights, the diameter is squared in Double and the result
                    ' is rounded to 2 places.
                    Dim W_20_Md As Decimal = Math.Round(V_20_Md * Q_Thep * FA_CC ^ 2, 2)
                    Dim x3_5_Md = Ycot - (2 * baove_thep_MD)
                    Dim x4_5_Md = Xcot - (2 * baove_thep_MD)
                    Dim d_60_Md As Decimal = 60
                    Dim p3_20_Md = FA_DAI_CC
                    ' Each tie runs around the column section less cover on every side, plus 120.
                    ' A 300 × 200 column with cover 50 gives (100 + 200) × 2 + 120 = 720.
                    Dim Ld_260_Md = (x3_5_Md + x4_5_Md) * 2 + 120
                    ' Ties are spaced A_FA_DAI_CC apart over the full height less 150, with one
                    ' more added for the end. For a height of 1000 at spacing 100, 850/100 = 8.5
                    ' rounds to even as 8, which gives 9 ties.
                    Dim n_260_Md = Math.Round(((HDM + HCM + Hcom) - 150) / A_FA_DAI_CC, 0) + 1
                    Dim Ldp_260_Md = n_260_Md * kc_2_cot
                    Dim Vp_260_Md = Ld_260_Md * Ldp_260_Md
                    Dim Wp_260_Md As Decimal = Math.Round(Vp_260_Md * Q_Thep * FA_DAI_CC ^ 2, 2)
                    ' The total steel for the group is the sum of the four rounded weights: the
                    ' two directions, the vertical bars and the ties.
                    Dim W_Md = W_20_Xx + W_20_Yy + W_20_Md + Wp_260_Md
                    Dim TenMD = "MÓNG MĐ" & i
                    ' The text shows the formula followed by its result. Each plan side grows by
                    ' BTL on both ends and BTL is also the thickness, with every dimension divided
                    ' by 1000. For 2 footings, Lx 2000, Ly 1500 and BTL 100, it reads
                    ' 2*2.2*1.7*0.1 = 0.748.
                    Dim KT_MD = kc_2_cot & "*" & ((Lx + 2 * BTL) / 1000) & "*" & ((Ly + 2 * BTL) / 1000) & "*" & (BTL / 1000) & " = " & Math.Round(kc_2_cot * (Lx + 2 * BTL) / 1000 * (Ly + 2 * BTL) / 1000 * BTL / 1000, 3)
                    ' This is the same figure as the end of the KT_MD text, kept as a number for
                    ' EX_DT_MDON.
                    Dim TikNenMD = Math.Round(kc_2_cot * ((Lx + 2 * BTL) / 1000 * (Ly + 2 * BTL) / 1000 * BTL / 1000), 3)
                    ' This is the perimeter of the base times HDM. Dividing HDM by 1000 after the
                    ' product gives the same value as dividing it first. With the numbers above
                    ' and HDM 300, the result is 2*2*(2+1.5)*0.3 = 4.2.
                    Dim BTLN_MD = kc_2_cot & "*" & 2 & "*(" & (Lx / 1000) & "+" & (Ly / 1000) & ")*" & (HDM / 1000) & " = " & Math.Round((((kc_2_cot * 2) * ((Lx / 1000) + (Ly / 1000)) * HDM) / 1000), 3)
                    Dim BTLC_MD = kc_2_cot & "*" & 2 & "*(" & (Xcot / 1000) & "+" & (Ycot / 1000) & ")*" & (Hcom / 1000) & " = " & Math.Round((((kc_2_cot * 2) * ((Xcot / 1000) + (Ycot / 1000)) * Hcom) / 1000), 3)
                    ' The numeric total adds the base and column perimeter areas, built from the
                    ' same terms as the two texts before it.
                    Dim BTLT_MD = Math.Round(kc_2_cot * (2 * ((Lx / 1000) + (Ly / 1000)) * HDM / 1000 + 2 * ((Xcot / 1000) + (Ycot / 1000)) * Hcom / 1000), 3)
                    ' The steel total appears on both sides of the equals sign because it is
                    ' already a single figure rather than a formula.
                    Dim BT_L_SL = Math.Round(W_Md, 3) & " = " & Math.Round(W_Md, 3)
                    Dim TkBTL_SL = Math.Round(W_Md, 3)
                    ' This is the plain box volume of the base, Lx × Ly × HDM, scaled by 1000 on
                    ' each dimension.
                    Dim VBTM_MD_1 = kc_2_cot & "*" & (Lx / 1000) & "*" & (Ly / 1000) & "*" & (HDM / 1000) & " = " & Math.Round(kc_2_cot * Lx / 1000 * Ly / 1000 * HDM / 1000, 3)
                    ' The sloped part uses h/6 × (bottom area + (sum of lengths) × (sum of widths)
                    ' + top area). The top is the column section widened by 0.1 after scaling.
                    ' With HCM 200, a base of 2 × 1.5 and a column of 0.3 × 0.2, the top is 0.4 ×
                    ' 0.3. The volume is 0.2/6 × (3 + 2.4 × 1.8 + 0.12) = 0.248, which comes to
                    ' 0.496 for two footings.
                    Dim VBTP_MD_1 = kc_2_cot & "*" & "(" & (HCM / 1000) & "/" & 6 & ")*(" & (Lx / 1000) & "*" & (Ly / 1000) & "+(" & (Lx / 1000) & "+" & (Xcot / 1000 + 0.1) & ")*(" & (Ly / 1000) & "+" & (Ycot / 1000 + 0.1) & ")+" & (Xcot / 1000 + 0.1) & "*" & (Ycot / 1000 + 0.1) & ")" & " = " & Math.Round(kc_2_cot * (HCM / 1000 / 6) * (Lx / 1000 * Ly / 1000 + (Lx / 1000 + (Xcot / 1000 + 0.1)) * (Ly / 1000 + (Ycot / 1000 + 0.1)) + (Xcot / 1000 + 0.1) * (Ycot / 1000 + 0.1)), 3)
                    Dim VBTC_MD_1 = kc_2_cot & "*" & (Xcot / 1000) & "*" & (Ycot / 1000) & "*" & (Hcom / 1000) & " = " & Math.Round(kc_2_cot * Xcot / 1000 * Ycot / 1000 * Hcom / 1000, 3)
                    ' The total adds the base, column and sloped volumes shown in the three texts.
                    ' With the figures above and Hcom 500, that is 1.8 + 0.06 + 0.496 = 2.356.
                    Dim TONGVBT_MD As Decimal = Math.Round(kc_2_cot * (Lx / 1000 * Ly / 1000 * HDM / 1000 + Xcot / 1000 * Ycot / 1000 * Hcom / 1000 + HCM / 1000 / 6 * (Lx / 1000 * Ly / 1000 + (Lx / 1000 + (Xcot / 1000 + 0.1)) * (Ly / 1000 + (Ycot / 1000 + 0.1)) + (Xcot / 1000 + 0.1) * (Ycot / 1000 + 0.1))), 3)
                    ' Each group's texts and totals go out in one call, at its X offset from pt
                    ' and at the same Y as pt.
                    xuat_tien_luong_ra_cad.EX_DT_MDON(pt.X + p1_MD, pt.Y, 3, TenMD, KT_MD, TikNenMD, BTLN_MD, BTLC_MD, BTLT_MD, BT_L_SL, TkBTL_SL, VBTM_MD_1, VBTP_MD_1, VBTC_MD_1, TONGVBT_MD)
                End With
            Next
        End If
    End Sub
End Class
