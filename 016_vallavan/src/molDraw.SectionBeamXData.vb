' Draws reinforced-concrete beam cross-sections into the active AutoCAD drawing, and adds
' model-space lines tagged with extended data. Draw_Section_Beam_Ex first appends an entry to
' TK_List and runs the SB_*_Shaped_Named routines. It then draws one section, or two placed side
' by side, by calling the border, bar, stirrup, mid-height bar and level-mark routines in a fixed
' order. Finally it sets the shared Delta_H. All geometry comes from the shared
' Beam_Section_Total_Info, General_Info and SYS_* settings, so these must be filled before drawing
' starts. Each XData line helper registers its application name through AddRegAppTableRecord
' before attaching XData to the new line.
Option Explicit On
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports sxCADCoreModule
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports sxCADCoreModule.Molfunction
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Partial Module molDraw

    ''' <summary>
    ''' Draws the longitudinal bars placed along the section's height, with their linking stirrups
    ''' and two labelled leaders. Bars sit in mirrored rows about Ym, which is half the drawn height
    ''' below Yo. An odd count puts one row on Ym itself; an even count puts rows half a step to
    ''' each side of it.
    ''' </summary>
    Sub Draw_SB_Mid_Typical(Xo As Decimal, Yo As Decimal, End_Section As Boolean)
        Dim B_M As Decimal = SYS_Draw_Scale_factor * Beam_Section_Total_Info.C_Section.A_B
        Dim H_M As Decimal = SYS_Draw_Scale_factor * Beam_Section_Total_Info.C_Section.B_H
        Dim Xm_Text As Decimal = Xo - B_M / 2 - 7 * SYS_D_TextH_SM
        ' Xm1 and Xm2 are the bar x positions, each inset from its face of the section by
        ' SYS_Bar_Ao1 + SYS_Bar_Ao2.
        Dim Xm1 As Decimal = Xo - B_M / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim Xm2 As Decimal = Xo + B_M / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim Ym As Decimal = Yo - H_M / 2
        ' The bar count is looked up from the unscaled section height, recovered by dividing the
        ' scale factor back out.
        Dim N_Bar As Integer = Bar_Mid_Typical_Num(H_M / SYS_Draw_Scale_factor)
        ' N_Bar_C is the number of rows on each side of the centre, and K_Bar is the parity. For
        ' example, 3 bars give N_Bar_C = 1 and K_Bar = 1, while 4 bars give N_Bar_C = 2 and K_Bar
        ' = 0.
        Dim N_Bar_C As Integer = Int(N_Bar / 2)
        Dim K_Bar As Integer = N_Bar - 2 * (N_Bar_C)
        ' The spacing splits the drawn height into N_Bar + 1 gaps before rounding; for example, a
        ' height of 600 with 2 bars gives 200. With zero bars it divides by 1, so no division by
        ' zero occurs before the exit below.
        Dim Delta_Y As Decimal = Round_10_Lower((H_M) / (N_Bar + 1))
        ' With no bars, nothing at all is drawn, including labels.
        If N_Bar = 0 Then Exit Sub
        ' Odd count: one row at Ym plus N_Bar_C rows above and below it, at whole steps. For
        ' example, 3 bars with Delta_Y = 150 give rows at Ym, Ym + 150 and Ym - 150.
        If K_Bar = 1 Then
            Add_SNode(Xm1, Ym)
            Add_SNode(Xm2, Ym)
            Add_Stirrup_Typical(Xm1, Ym, Xm2 - Xm1)
            For i = 1 To N_Bar_C
                Add_SNode(Xm1, Ym + Delta_Y * i)
                Add_SNode(Xm2, Ym + Delta_Y * i)
                Add_Stirrup_Typical(Xm1, Ym + Delta_Y * i, Xm2 - Xm1)
                Add_SNode(Xm1, Ym - Delta_Y * i)
                Add_SNode(Xm2, Ym - Delta_Y * i)
                Add_Stirrup_Typical(Xm1, Ym - Delta_Y * i, Xm2 - Xm1)
            Next
            ' "%%c" is AutoCAD's text code for the diameter symbol.
            Dim Sothep As String = "2%%c" & SYS_Bar_Typical_Mid_Fi
            Dim Dh As Decimal = MD_N
            ' Leaders run from both centre-row bars diagonally down-left by Dh, then a horizontal
            ' line joins them and reaches Xm_Text, where the label and tag are placed.
            Add_Line(Xm1, Ym, Xm1 - 0.5 * Dh, Ym - Dh, LA_KHAC)
            Add_Line(Xm2, Ym, Xm2 - 0.5 * Dh, Ym - Dh, LA_KHAC)
            Add_Line(Xm_Text, Ym - Dh, Xm2 - 0.5 * Dh, Ym - Dh, LA_KHAC)
            Add_SoThep(Xm_Text - SYS_D_TextH_SM, Ym - Dh, Beam_Section_Total_Info.L_Bar_Mid_Typical.A_Label)
            Add_Text_L_SMText(Xm_Text + SYS_D_TextH_SM * 0.4, Ym - Dh + SYS_D_TextH_SM * 0.32, Sothep)
            ' The stirrup label carries a leading count only when more than one bar exists; a
            ' single bar drops the number.
            If N_Bar > 1 Then
                Sothep = CStr(N_Bar) & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
            Else
                Sothep = "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
            End If
            ' The stirrup label line sits 1.2 small-text heights above the centre row, clear of
            ' the bar leader below it.
            Dh = 1.2 * SYS_D_TextH_SM
            Add_Line(Xm_Text, Ym + Dh, Xo, Ym + Dh, LA_KHAC)
            Add_SoThep(Xm_Text - SYS_D_TextH_SM, Ym + Dh, Beam_Section_Total_Info.N_Stirrup_Mid_Typical.A_Label)
            Add_Text_L_SMText(Xm_Text + SYS_D_TextH_SM * 0.4, Ym + Dh + SYS_D_TextH_SM * 0.32, Sothep)
            ' With a single bar, a vertical line drops from the label line to that bar's stirrup.
            ' Otherwise the line spans the top and bottom rows, with a tick at each end.
            If N_Bar = 1 Then
                Add_Line(Xo, Ym + Dh, Xo, Ym + SYS_Bar_Ao2, LA_KHAC)
                Add_Stick(Xo, Ym + SYS_Bar_Ao2)
            Else
                Add_Line(Xo, Ym + Delta_Y * N_Bar_C + SYS_Bar_Ao2, Xo, Ym - Delta_Y * N_Bar_C + SYS_Bar_Ao2, LA_KHAC)
                Add_Stick(Xo, Ym + Delta_Y * N_Bar_C + SYS_Bar_Ao2)
                Add_Stick(Xo, Ym - Delta_Y * N_Bar_C + SYS_Bar_Ao2)
            End If
        Else
            ' Even count: rows sit at odd half-steps from Ym, so none lies on the centre. For
            ' example, 2 bars with Delta_Y = 200 give rows at Ym + 100 and Ym - 100.
            For i = 1 To N_Bar_C
                Add_SNode(Xm1, Ym + Delta_Y * (i - 0.5))
                Add_SNode(Xm2, Ym + Delta_Y * (i - 0.5))
                Add_Stirrup_Typical(Xm1, Ym + Delta_Y * (i - 0.5), Xm2 - Xm1)
                Add_SNode(Xm1, Ym - Delta_Y * (i - 0.5))
                Add_SNode(Xm2, Ym - Delta_Y * (i - 0.5))
                Add_Stirrup_Typical(Xm1, Ym - Delta_Y * (i - 0.5), Xm2 - Xm1)
            Next
            Dim Sothep As String = "2%%c" & SYS_Bar_Typical_Mid_Fi
            Dim Dh As Decimal = MD_N
            ' The bar leaders start from the lower row nearest the centre, at Ym - 0.5·Delta_Y,
            ' because no bar sits on Ym.
            Add_Line(Xm1, Ym - 0.5 * Delta_Y, Xm1 - 0.5 * Dh, Ym - 0.5 * Delta_Y - Dh, LA_KHAC)
            Add_Line(Xm2, Ym - 0.5 * Delta_Y, Xm2 - 0.5 * Dh, Ym - 0.5 * Delta_Y - Dh, LA_KHAC)
            Add_Line(Xm_Text, Ym - 0.5 * Delta_Y - Dh, Xm2 - 0.5 * Dh, Ym - 0.5 * Delta_Y - Dh, LA_KHAC)
            Add_SoThep(Xm_Text - SYS_D_TextH_SM, Ym - 0.5 * Delta_Y - Dh, Beam_Section_Total_Info.L_Bar_Mid_Typical.A_Label)
            Add_Text_L_SMText(Xm_Text + SYS_D_TextH_SM * 0.4, Ym - 0.5 * Delta_Y - Dh + SYS_D_TextH_SM * 0.32, Sothep)
            ' No count check is needed here, since an even non-zero count is at least 2.
            Sothep = CStr(N_Bar) & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
            Dh = 1.2 * SYS_D_TextH_SM
            Add_Line(Xm_Text, Ym - 0.5 * Delta_Y + Dh, Xo, Ym - 0.5 * Delta_Y + Dh, LA_KHAC)
            Add_SoThep(Xm_Text - SYS_D_TextH_SM, Ym - 0.5 * Delta_Y + Dh, Beam_Section_Total_Info.N_Stirrup_Mid_Typical.A_Label)
            Add_Text_L_SMText(Xm_Text + SYS_D_TextH_SM * 0.4, Ym - 0.5 * Delta_Y + Dh + SYS_D_TextH_SM * 0.32, Sothep)
            ' The vertical marker line spans the outermost rows at ±(N_Bar_C - 0.5)·Delta_Y,
            ' shifted up by SYS_Bar_Ao2 like the odd-count case.
            Add_Line(Xo, Ym + Delta_Y * (N_Bar_C - 0.5) + SYS_Bar_Ao2, Xo, Ym - Delta_Y * (N_Bar_C - 0.5) + SYS_Bar_Ao2, LA_KHAC)
            Add_Stick(Xo, Ym + Delta_Y * (N_Bar_C - 0.5) + SYS_Bar_Ao2)
            Add_Stick(Xo, Ym - Delta_Y * (N_Bar_C - 0.5) + SYS_Bar_Ao2)
        End If
    End Sub

    ''' <summary>
    ''' Places the level mark to the right of the section, passing Yo and the level value from
    ''' General_Info.D_EL. Xg clears half the drawn width plus two MD_N units and 0.64 of a small
    ''' text height.
    ''' </summary>
    Sub Draw_SB_CosCD(Xo As Decimal, Yo As Decimal)
        Dim B_M As Decimal = SYS_Draw_Scale_factor * Beam_Section_Total_Info.C_Section.A_B
        Dim H_M As Decimal = SYS_Draw_Scale_factor * Beam_Section_Total_Info.C_Section.B_H
        Dim Dx1 = Beam_Section_Total_Info.C_Section.C_Dx * SYS_Draw_Scale_factor
        Dim Xg, Yg As Decimal
        Yg = Yo : Xg = Xo + B_M / 2 + 2 * MD_N + 0.64 * SYS_D_TextH_SM : Yg = Yo - H_M
        ' Sections under 700 units of unscaled height put the mark at Xg + SYS_D_DimFoot2; deeper
        ' ones push it a further SYS_D_DimFoot1 to the right.
        If H_M / SYS_Draw_Scale_factor < 700 Then
            Add_CosCD(Xg + SYS_D_DimFoot2, Yo, General_Info.D_EL)
        Else
            Add_CosCD(Xg + SYS_D_DimFoot1 + SYS_D_DimFoot2, Yo, General_Info.D_EL)
        End If
    End Sub
    ''' <summary>
    ''' Entry point for one beam: records its data in TK_List, draws its section or sections with
    ''' titles, then sets Delta_H.
    ''' </summary>
    Sub Draw_Section_Beam_Ex(Xo As Decimal, Yo As Decimal)

        ' B is the horizontal spacing between the two sections' origins in the two-section layout.
        Dim B As Decimal = 2000 * SYS_Draw_Scale_factor
        ' TK_Num is incremented before indexing, so the new entry goes at the next slot, and
        ' TK_List must already have room for it.
        TK_Num += 1
        With TK_List(TK_Num)
            .A_Symbol = 1
            .B_Name = General_Info.A_Label.Trim
            .E_SL = General_Info.C_Quantity
            .D_Fi = SB_Concrete_Volumn()
            ' These routines run after the entry's fields are set and before any geometry is
            ' drawn.
            SB_Bar_Main_Bottom_Shaped_Named()
            SB_Bar_Add_Bottom_Shaped_Named()
            SB_Bar_Main_Top_Shaped_Named()
            SB_Bar_Add_Top_Shaped_Named()
            SB_Bar_Top_Typical_Shaped_Named()
            SB_Stirrup_Shaped_Named()
            SB_Bar_Mid_Typical_Shaped_Named()
            SB_CONKE_Shaped_Named()
        End With

        ' A single section gets one title giving the label, quantity and length. Otherwise two
        ' sections are drawn, each with its own caption, under one shared title.
        If Beam_Section_Total_Info.A_SectionNum = 1 Then

            Draw_Section_Border(Xo, Yo, Beam_Section_Total_Info.C_Section, Beam_Section_Total_Info.D_Slab, General_Info.E_Axis_Label)
            Draw_SB_Stirrup_Ex(Xo, Yo, True)
            Draw_SB_Main_Top_Bar(Xo, Yo)
            Draw_SB_Add_Top_M_Bar(Xo, Yo, True)
            Draw_SB_Add_Top_K_Bar(Xo, Yo, True)
            Draw_SB_Main_Bottom_Bar(Xo, Yo)
            Draw_SB_Add_Bottom_K_Bar(Xo, Yo, True)

            Draw_SB_CONKE(Xo, Yo, True)
            Draw_SB_Mid_Typical(Xo, Yo, True)
            Draw_SB_CosCD(Xo, Yo)

            ' "%%u" toggles underlining in AutoCAD text.
            Dim Textline As String = "%%uDẦM " & General_Info.A_Label.Trim & " (SL: " & General_Info.C_Quantity & ") L= " & Beam_Section_Total_Info.B_L.ToString.Trim   ' 1 line streching
            Dim Yt1 As Decimal
            ' When axis labels are enabled, the title drops below the section by one DimFoot1 plus
            ' room for two small and six big text heights. Otherwise it drops by two DimFoot1 and
            ' four big text heights.
            If General_Info.E_Axis_Label.B_Enable Then
                Yt1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - SYS_D_DimFoot1 - 2 * SYS_D_TextH_SM - 6 * SYS_D_TextH_BIG
            Else
                Yt1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - 2 * SYS_D_DimFoot1 - 4 * SYS_D_TextH_BIG
            End If
            Add_Text_M_BIGText_with_Layer_WFactor(Xo, Yt1, Textline, LA_TEXT(), 0.7)
        Else
            ' Z is the caption row under each section. Yt1 is the shared title row, which in both
            ' branches sits 2.4 big-text heights below Z (8.4 - 6 and 6.4 - 4).
            Dim Z, Yt1 As Decimal
            If General_Info.E_Axis_Label.B_Enable Then
                Z = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - SYS_D_DimFoot1 - 2 * SYS_D_TextH_SM - 6 * SYS_D_TextH_BIG
                Yt1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - SYS_D_DimFoot1 - 2 * SYS_D_TextH_SM - 8.4 * SYS_D_TextH_BIG
            Else
                Z = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - 2 * SYS_D_DimFoot1 - 4 * SYS_D_TextH_BIG
                Yt1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - 2 * SYS_D_DimFoot1 - 6.4 * SYS_D_TextH_BIG
            End If


            Draw_Section_Border(Xo, Yo, Beam_Section_Total_Info.C_Section, Beam_Section_Total_Info.D_Slab, General_Info.E_Axis_Label)
            Draw_SB_Stirrup_Ex(Xo, Yo, True)
            Draw_SB_Main_Top_Bar(Xo, Yo)
            Draw_SB_Add_Top_M_Bar(Xo, Yo, True)
            Draw_SB_Add_Top_K_Bar(Xo, Yo, True)
            Draw_SB_Main_Bottom_Bar(Xo, Yo)
            Draw_SB_Add_Bottom_K_Bar(Xo, Yo, True)
            Draw_SB_CONKE(Xo, Yo, True)
            Draw_SB_Mid_Typical(Xo, Yo, True)
            Draw_SB_CosCD(Xo, Yo)
            Add_Text_M_BIGText_with_Layer_WFactor(Xo, Z, "%%uMẶT CẮT ĐẦU GỐI", LA_TEXT(), 0.65)
            Draw_Section_Border(Xo + B, Yo, Beam_Section_Total_Info.C_Section, Beam_Section_Total_Info.D_Slab, General_Info.E_Axis_Label)
            ' The second section repeats the same sequence shifted by B, passing False where the
            ' first passed True.
            Draw_SB_Stirrup_Ex(Xo + B, Yo, False)
            Draw_SB_Main_Top_Bar(Xo + B, Yo)
            Draw_SB_Add_Top_M_Bar(Xo + B, Yo, False)
            Draw_SB_Add_Top_K_Bar(Xo + B, Yo, False)
            Draw_SB_Main_Bottom_Bar(Xo + B, Yo)
            Draw_SB_Add_Bottom_K_Bar(Xo + B, Yo, False)
            Draw_SB_CONKE(Xo + B, Yo, False)
            Draw_SB_Mid_Typical(Xo + B, Yo, False)
            Draw_SB_CosCD(Xo + B, Yo)
            Add_Text_M_BIGText_with_Layer_WFactor(Xo + B, Z, "%%uMẶT CẮT GIỮA NHỊP", LA_TEXT(), 0.65)
            Dim Textline As String = "%%uDẦM " & General_Info.A_Label.Trim & " (L= " & Beam_Section_Total_Info.B_L.ToString.Trim & ")"   ' 1 line streching
            ' The shared title is centred between the two sections at Xo + B/2.
            Add_Text_M_BIGText_with_Layer_WFactor(Xo + B / 2, Yt1, Textline, LA_TEXT(), 0.7)

        End If

        ' Delta_H becomes the larger of 2800 scaled units and 1800 plus the unscaled height, plus
        ' 500. For example, with a scale of 1 and B_H = 600, this is max(2800, 2400) + 500 = 3300.
        Dim Hv As Decimal = System.Math.Max(2800 * SYS_Draw_Scale_factor, 1800 + Beam_Section_Total_Info.C_Section.B_H)
        Delta_H = Hv + 500
    End Sub
    ''' <summary>
    ''' Ensures an application name exists in the drawing's RegApp table, since XData may only be
    ''' attached under a registered name. It works in its own transaction, started while the
    ''' caller's transaction is still open.
    ''' </summary>
    Sub AddRegAppTableRecord(ByVal regAppName As String)

        Dim Doc_Act As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim Ed_Act As Autodesk.AutoCAD.EditorInput.Editor = Doc_Act.Editor
        Dim Db_Act As Autodesk.AutoCAD.DatabaseServices.Database = Doc_Act.Database
        Dim Trans_Act As Autodesk.AutoCAD.DatabaseServices.Transaction = Doc_Act.TransactionManager.StartTransaction
        Using Trans_Act
            Dim rAppTbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable = Trans_Act.GetObject(Db_Act.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)
            ' When the name is already registered, it leaves without committing; nothing was
            ' changed, so the transaction is simply disposed.
            If rAppTbl.Has(regAppName) = True Then Exit Sub
            ' The table was opened for read to allow the cheap check; it is upgraded to write only
            ' when a record must be added.
            rAppTbl.UpgradeOpen
            Dim rAppTblRec As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
            rAppTblRec.Name = regAppName
            rAppTbl.Add(rAppTblRec)
            Trans_Act.AddNewlyCreatedDBObject(rAppTblRec, True)
            Trans_Act.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Adds one line in model space on layer LA_BT, carrying XData under the XData_DAM application
    ''' name with one ASCII string. Zero-length lines are skipped, so no degenerate entity is
    ''' created.
    ''' </summary>
    Sub Add_Line_Xdata_DAM(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, XData_String As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim Doc_Act As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim Db_Act As Autodesk.AutoCAD.DatabaseServices.Database = Doc_Act.Database
        Using Tt As Autodesk.AutoCAD.DatabaseServices.Transaction = Db_Act.TransactionManager.StartTransaction()
            Dim Bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = CType(Tt.GetObject(Db_Act.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
            Dim Btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = CType(Tt.GetObject(Bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            Dim Db_AC As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(X1, Y1, 0), New Autodesk.AutoCAD.Geometry.Point3d(X2, Y2, 0))
            ' Database defaults are applied first, so that the explicit layer set next is not
            ' overwritten.
            Db_AC.SetDatabaseDefaults()
            Db_AC.Layer = LA_BT()
            Dim regAppName As String
            regAppName = XData_DAM
            ' The name must be registered before XData referencing it is assigned; otherwise
            ' AutoCAD rejects the XData.
            AddRegAppTableRecord(regAppName)
            ' The result buffer must begin with the application-name code, followed by the string
            ' payload.
            Dim Rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName), regAppName),
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString), XData_String))
            Db_AC.XData = Rb
            Btr.AppendEntity(Db_AC)
            ' The line is appended to model space first, then handed to the transaction, so that
            ' it is tracked and kept on commit.
            Tt.AddNewlyCreatedDBObject(Db_AC, True)
            Tt.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Same as Add_Line_Xdata_DAM, except that the XData is filed under the XData_COT application
    ''' name.
    ''' </summary>
    Sub Add_Line_Xdata_COT(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, XData_String As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim Doc_Act As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim Db_Act As Autodesk.AutoCAD.DatabaseServices.Database = Doc_Act.Database
        Using Tt As Autodesk.AutoCAD.DatabaseServices.Transaction = Db_Act.TransactionManager.StartTransaction()
            Dim Bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = CType(Tt.GetObject(Db_Act.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
            Dim Btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = CType(Tt.GetObject(Bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            Dim Db_AC As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(X1, Y1, 0), New Autodesk.AutoCAD.Geometry.Point3d(X2, Y2, 0))
            Db_AC.SetDatabaseDefaults()
            Db_AC.Layer = LA_BT()
            Dim regAppName As String
            regAppName = XData_COT
            AddRegAppTableRecord(regAppName)
            Dim Rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName), regAppName),
                New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString), XData_String))
            Db_AC.XData = Rb
            Btr.AppendEntity(Db_AC)
            Tt.AddNewlyCreatedDBObject(Db_AC, True)
            Tt.Commit()
        End Using

    End Sub

End Module
