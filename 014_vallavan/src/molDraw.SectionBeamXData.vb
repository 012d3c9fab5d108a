' Draws reinforced-concrete beam cross-sections in AutoCAD and adds model-space lines that carry
' extended data. Draw_Section_Beam_Ex is the entry point: it adds a schedule row, runs the
' SB_*_Shaped_Named steps, then draws each section. A section is drawn as a border, then stirrups,
' top bars, bottom bars, side bars (Draw_SB_Mid_Typical) and the elevation marker (Draw_SB_CosCD),
' then titled. Every size is read from the shared Beam_Section_Total_Info and General_Info and
' multiplied by SYS_Draw_Scale_factor. The Xdata helpers call AddRegAppTableRecord before
' attaching their application name, since the name must be registered first.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Partial Module molDraw

#Region "VE KET CAU"
    ''' <summary>
    ''' Draws the mid-height side bars on both faces of a section whose top-centre is (Xo, Yo). Each
    ''' bar level gets a pair of bar nodes joined by a tie, and the levels sit symmetrically about
    ''' mid-height. Two labelled leaders are added: one for the bars and one for the ties.
    ''' </summary>
    Public Sub Draw_SB_Mid_Typical(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal End_Section As Boolean)
        Dim L_dummy As Decimal, H_dummy As Decimal
        L_dummy = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        H_dummy = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        Dim Label_Xo As Decimal, Xo1 As Decimal, Xo2 As Decimal, Yo1 As Decimal
        ' Labels and leader lines start 7 small-text heights left of the section's left face.
        Label_Xo = Xo - L_dummy / 2 - 7 * SYS_D_TextH_SM

        ' Bar centres are inset from each face by SYS_Bar_Ao1 + SYS_Bar_Ao2.
        Xo1 = Xo - L_dummy / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Xo2 = Xo + L_dummy / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' Yo is the top edge, so Yo1 is the section's mid-height.
        Yo1 = Yo - H_dummy / 2

        Dim num_Bar_Mid_Typical As Integer, num_Bar_Mid_Typical_dummy As Integer, num_Bar_Mid_Typical_resi As Integer

        ' The count is looked up from the unscaled section height B_H, not from the drawing
        ' height.
        num_Bar_Mid_Typical = Bar_Mid_Typical_Num(H_dummy / SYS_Draw_Scale_factor)
        ' Splits the count into levels per half and a remainder. For example, 3 gives 1 per half
        ' with remainder 1 (odd), and 4 gives 2 per half with remainder 0 (even).
        num_Bar_Mid_Typical_dummy = Int(num_Bar_Mid_Typical / 2)
        num_Bar_Mid_Typical_resi = num_Bar_Mid_Typical - 2 * num_Bar_Mid_Typical_dummy
        Dim dummy As Decimal
        ' Spacing is the scaled height divided into n+1 equal gaps, passed through Round_10_Lower.
        ' It is computed before the zero check, and n+1 keeps the divisor at least 1.
        dummy = Round_10_Lower(H_dummy / (num_Bar_Mid_Typical + 1))

        ' With no side bars, nothing is drawn: no nodes, ties or labels.
        If num_Bar_Mid_Typical = 0 Then Exit Sub

        ' Odd count: one level sits exactly at mid-height and the others are paired at ±k
        ' spacings. For n=3 the levels are Yo1 and Yo1±spacing.
        If num_Bar_Mid_Typical_resi = 1 Then
            'Ve thanh giua - truong hop so thanh le
            Add_SNode(Xo1, Yo1)
            Add_SNode(Xo2, Yo1)
            Add_Stirrup_Typical(Xo1, Yo1, Xo2 - Xo1)

            Dim n_dummy As Integer
            For n_dummy = 1 To num_Bar_Mid_Typical_dummy
                Add_SNode(Xo1, Yo1 + dummy * n_dummy)
                Add_SNode(Xo2, Yo1 + dummy * n_dummy)
                Add_Stirrup_Typical(Xo1, Yo1 + dummy * n_dummy, Xo2 - Xo1)

                Add_SNode(Xo1, Yo1 - dummy * n_dummy)
                Add_SNode(Xo2, Yo1 - dummy * n_dummy)
                Add_Stirrup_Typical(Xo1, Yo1 - dummy * n_dummy, Xo2 - Xo1)
            Next

            Dim dummy_text As String, dummy_height As Decimal

            ' %%c is the AutoCAD diameter symbol. The bar label is anchored on the mid-height
            ' level.
            dummy_text = "2%%c" & SYS_Bar_Typical_Mid_Fi
            dummy_height = SYS_D_TextH_SM * 0.8
            ' Two slanted leaders run down-left from the bar nodes to a horizontal line that
            ' extends back to Label_Xo.
            Add_Line(Xo1, Yo1, Xo1 - dummy_height * 0.5, Yo1 - dummy_height, "LA.KHAC")
            Add_Line(Xo2, Yo1, Xo2 - dummy_height * 0.5, Yo1 - dummy_height, "LA.KHAC")
            Add_Line(Label_Xo, Yo1 - dummy_height, Xo2 - dummy_height * 0.5, Yo1 - dummy_height, "LA.KHAC")
            Add_SoThep(Label_Xo - SYS_D_TextH_SM, Yo1 - dummy_height, Beam_Section_Total_Info.L_Bar_Mid_Typical.A_Label)

            Add_Text_L_SMText(Label_Xo + SYS_D_TextH_SM * 0.4, Yo1 - dummy_height + 0.32 * SYS_D_TextH_SM, dummy_text)

            ' With a single level, the tie label omits the count prefix.
            If num_Bar_Mid_Typical > 1 Then
                dummy_text = num_Bar_Mid_Typical & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
            Else
                dummy_text = "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
            End If

            ' The tie label sits above mid-height, mirroring the bar label that sits below it.
            dummy_height = SYS_D_TextH_SM * 1.2
            Add_Line(Label_Xo, Yo1 + dummy_height, Xo, Yo1 + dummy_height, "LA.KHAC")
            Add_SoThep(Label_Xo - SYS_D_TextH_SM, Yo1 + dummy_height, Beam_Section_Total_Info.N_Stirrup_Mid_Typical.A_Label)

            Add_Text_L_SMText(Label_Xo + SYS_D_TextH_SM * 0.4, Yo1 + dummy_height + 0.32 * SYS_D_TextH_SM, dummy_text)

            ' A single level gets a short vertical leader from the label line down to the tie,
            ' ended by a tick. Otherwise one vertical line spans the top and bottom levels, with a
            ' tick at each end. Both are raised by SYS_Bar_Ao2.
            If num_Bar_Mid_Typical = 1 Then
                Add_Line(Xo, Yo1 + dummy_height, Xo, Yo1 + SYS_Bar_Ao2, "LA.KHAC")
                Add_Stick(Xo, Yo1 + SYS_Bar_Ao2)
            Else
                Add_Line(Xo, Yo1 + dummy * num_Bar_Mid_Typical_dummy + SYS_Bar_Ao2, Xo, Yo1 - dummy * num_Bar_Mid_Typical_dummy + SYS_Bar_Ao2, "LA.KHAC")
                Add_Stick(Xo, Yo1 + dummy * num_Bar_Mid_Typical_dummy + SYS_Bar_Ao2)
                Add_Stick(Xo, Yo1 - dummy * num_Bar_Mid_Typical_dummy + SYS_Bar_Ao2)
            End If
        Else
            'Ve thanh giua - truong hop so thanh chan
            Dim n_dummy As Integer
            For n_dummy = 1 To num_Bar_Mid_Typical_dummy
                Add_SNode(Xo1, Yo1 + dummy * (n_dummy - 0.5))
                Add_SNode(Xo2, Yo1 + dummy * (n_dummy - 0.5))
                Add_Stirrup_Typical(Xo1, Yo1 + dummy * (n_dummy - 0.5), Xo2 - Xo1)

                Add_SNode(Xo1, Yo1 - dummy * (n_dummy - 0.5))
                Add_SNode(Xo2, Yo1 - dummy * (n_dummy - 0.5))
                Add_Stirrup_Typical(Xo1, Yo1 - dummy * (n_dummy - 0.5), Xo2 - Xo1)
            Next

            Dim dummy_text As String, dummy_height As Decimal

            dummy_text = "2%%c" & SYS_Bar_Typical_Mid_Fi
            dummy_height = SYS_D_TextH_SM * 0.8
            ' Labels anchor on the first level below mid-height (Yo1 − 0.5·spacing) instead of on
            ' Yo1.
            Add_Line(Xo1, Yo1 - dummy * 0.5, Xo1 - dummy_height * 0.5, Yo1 - dummy * 0.5 - dummy_height, "LA.KHAC")
            Add_Line(Xo2, Yo1 - dummy * 0.5, Xo2 - dummy_height * 0.5, Yo1 - dummy * 0.5 - dummy_height, "LA.KHAC")
            Add_Line(Label_Xo, Yo1 - dummy * 0.5 - dummy_height, Xo2 - dummy_height * 0.5, Yo1 - dummy * 0.5 - dummy_height, "LA.KHAC")
            Add_SoThep(Label_Xo - SYS_D_TextH_SM, Yo1 - dummy * 0.5 - dummy_height, Beam_Section_Total_Info.L_Bar_Mid_Typical.A_Label)

            Add_Text_L_SMText(Label_Xo + SYS_D_TextH_SM * 0.4, Yo1 - dummy * 0.5 - dummy_height + 0.32 * SYS_D_TextH_SM, dummy_text)

            ' The count here is always at least 2, so the count prefix is always written.
            dummy_text = num_Bar_Mid_Typical & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
            dummy_height = SYS_D_TextH_SM * 1.2
            Add_Line(Label_Xo, Yo1 - dummy * 0.5 + dummy_height, Xo, Yo1 - dummy * 0.5 + dummy_height, "LA.KHAC")
            Add_SoThep(Label_Xo - SYS_D_TextH_SM, Yo1 - dummy * 0.5 + dummy_height, Beam_Section_Total_Info.N_Stirrup_Mid_Typical.A_Label)
            Add_Text_L_SMText(Label_Xo + SYS_D_TextH_SM * 0.4, Yo1 - dummy * 0.5 + dummy_height + 0.32 * SYS_D_TextH_SM, dummy_text)

            ' The vertical leader spans the outermost levels, ±(n/2−0.5) spacings, raised by
            ' SYS_Bar_Ao2 and ticked at both ends.
            Add_Line(Xo, Yo1 + dummy * (num_Bar_Mid_Typical_dummy - 0.5) + SYS_Bar_Ao2, Xo, Yo1 - dummy * (num_Bar_Mid_Typical_dummy - 0.5) + SYS_Bar_Ao2, "LA.KHAC")
            Add_Stick(Xo, Yo1 + dummy * (num_Bar_Mid_Typical_dummy - 0.5) + SYS_Bar_Ao2)
            Add_Stick(Xo, Yo1 - dummy * (num_Bar_Mid_Typical_dummy - 0.5) + SYS_Bar_Ao2)
        End If
    End Sub
    ''' <summary>
    ''' Places the elevation marker for General_Info.D_EL at the section's top edge, to the right of
    ''' the section.
    ''' </summary>
    Public Sub Draw_SB_CosCD(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim L_dummy As Decimal, H_dummy As Decimal, CD_dummy As Decimal
        L_dummy = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        H_dummy = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        CD_dummy = Beam_Section_Total_Info.C_Section.C_Dx * SYS_Draw_Scale_factor
        Dim El_dummy As Decimal, Yo1 As Decimal, Xo1 As Decimal

        Yo1 = Yo
        El_dummy = Yo - H_dummy
        ' The marker base sits 1.6 + 0.64 = 2.24 small-text heights right of the right face.
        Xo1 = Xo + L_dummy / 2 + (1.6 * SYS_D_TextH_SM) + 0.64 * SYS_D_TextH_SM

        ' The threshold uses the unscaled height. A 600-high beam gets only SYS_D_DimFoot2 as
        ' extra offset, while 700 or more adds SYS_D_DimFoot1 as well.
        If H_dummy / SYS_Draw_Scale_factor < 700 Then
            Add_CosCD(Xo1 + SYS_D_DimFoot2, Yo, General_Info.D_EL)
        Else
            Add_CosCD(Xo1 + SYS_D_DimFoot1 + SYS_D_DimFoot2, Yo, General_Info.D_EL)
        End If
    End Sub
    ''' <summary>
    ''' Draws one beam's sections at (Xo, Yo) and records its schedule row. It also leaves the
    ''' vertical space consumed in Delta_H.
    ''' </summary>
    Public Sub Draw_Section_Beam_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Delta_Scale_Xo As Decimal
        Dim Yo1 As Decimal
        ' A second section, when drawn, is shifted 2000 unscaled units to the right.
        Delta_Scale_Xo = 2000 * SYS_Draw_Scale_factor

        ' Appends a row at the incremented TK_Num, so TK_List must have room for that index. The
        ' row holds the label, the quantity and the concrete volume from SB_Concrete_Volumn.
        TK_Num = TK_Num + 1
        With TK_List(TK_Num)
            .A_Symbol = 1
            .B_Name = General_Info.A_Label.Trim
            .E_SL = General_Info.C_Quantity
            .D_Fi = SB_Concrete_Volumn()
        End With
        'TAO PT BLOCK FI TREN THANH  
        SB_Bar_Main_Bottom_Shaped_Named()
        SB_Bar_Add_Bottom_Shaped_Named()
        SB_Bar_Main_Top_Shaped_Named()
        SB_Bar_Add_Top_Shaped_Named()
        SB_Bar_Top_Typical_Shaped_Named()
        SB_Stirrup_Shaped_Named()
        SB_Bar_Mid_Typical_Shaped_Named()
        SB_CONKE_Shaped_Named()
        ' One section draws a single cut titled with the beam name. Otherwise a support cut (flags
        ' True) and a midspan cut (flags False) are drawn side by side.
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

            Dim dummy As String
            dummy = "%%u" & "DẦM " & General_Info.A_Label.Trim & " (L= " & Beam_Section_Total_Info.B_L.ToString.Trim & ")"
            If General_Info.E_Axis_Label.B_Enable Then
                ' The title drops further when the axis label is enabled, to clear it.
                Yo1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - SYS_D_DimFoot1 - 2 * SYS_D_TextH_SM - 6 * SYS_D_TextH_BIG
            Else
                Yo1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - 2 * SYS_D_DimFoot1 - 4 * SYS_D_TextH_BIG
            End If

            Add_Text_M_BIGText_with_Layer_WFactor(Xo, Yo1, dummy, "LA.TEXT", 0.7D)
        Else
            Dim Yo2 As Decimal
            If General_Info.E_Axis_Label.B_Enable Then
                Yo1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - SYS_D_DimFoot1 - 2 * SYS_D_TextH_SM - 6 * SYS_D_TextH_BIG
                ' Yo2 lies 2.4 big-text heights below Yo1, so the beam title sits under the two
                ' section titles.
                Yo2 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - SYS_D_DimFoot1 - 2 * SYS_D_TextH_SM - 8.4 * SYS_D_TextH_BIG
            Else
                Yo1 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - 2 * SYS_D_DimFoot1 - 4 * SYS_D_TextH_BIG
                Yo2 = Yo - Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor - SYS_DB_H4 - 2 * SYS_D_DimFoot1 - 6.4 * SYS_D_TextH_BIG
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

            Add_Text_M_BIGText_with_Layer_WFactor(Xo, Yo1, "%%u" & "MẶT CẮT ĐẦU GỐI", "LA.TEXT", 0.65D)

            ' The midspan cut repeats the same drawing sequence at the shifted X with the flags
            ' set False.
            Draw_Section_Border(Xo + Delta_Scale_Xo, Yo, Beam_Section_Total_Info.C_Section, Beam_Section_Total_Info.D_Slab, General_Info.E_Axis_Label)
            Draw_SB_Stirrup_Ex(Xo + Delta_Scale_Xo, Yo, False)

            Draw_SB_Main_Top_Bar(Xo + Delta_Scale_Xo, Yo)
            Draw_SB_Add_Top_M_Bar(Xo + Delta_Scale_Xo, Yo, False)
            Draw_SB_Add_Top_K_Bar(Xo + Delta_Scale_Xo, Yo, False)
            Draw_SB_Main_Bottom_Bar(Xo + Delta_Scale_Xo, Yo)
            Draw_SB_Add_Bottom_K_Bar(Xo + Delta_Scale_Xo, Yo, False)
            Draw_SB_CONKE(Xo + Delta_Scale_Xo, Yo, False)
            Draw_SB_Mid_Typical(Xo + Delta_Scale_Xo, Yo, False)

            Draw_SB_CosCD(Xo + Delta_Scale_Xo, Yo)

            Add_Text_M_BIGText_with_Layer_WFactor(Xo + Delta_Scale_Xo, Yo1, "%%u" & "MẶT CẮT GIỮA NHỊP", "LA.TEXT", 0.65D)

            Dim dummy As String
            dummy = "%%u" & "DẦM " & General_Info.A_Label.Trim & " (L= " & Beam_Section_Total_Info.B_L.ToString.Trim & ")"
            ' The beam title is centred between the two cuts.
            Add_Text_M_BIGText_with_Layer_WFactor(Xo + Delta_Scale_Xo / 2, Yo2, dummy, "LA.TEXT", 0.7D)
        End If

        Dim D_dummy As Decimal

        ' The unscaled height B_H is added to a fixed 1800, while 2800 is scaled. With scale 1 and
        ' B_H 600, this gives max(2800, 2400) = 2800, so Delta_H = 3300.
        D_dummy = Math.Max(2800 * SYS_Draw_Scale_factor, 1800 + Beam_Section_Total_Info.C_Section.B_H)

        Delta_H = D_dummy + 500
    End Sub
#End Region

#Region "TKHAI"
    ''' <summary>
    ''' Registers regAppName in the drawing's RegAppTable if it is not already present. Xdata whose
    ''' 1001 group names an unregistered application cannot be attached.
    ''' </summary>
    Public Sub AddRegAppTableRecord(ByVal regAppName As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        ' The transaction is committed only when a record was added. When the name already exists,
        ' it is disposed without a commit, which discards the read.
        Dim tr As Transaction = doc.TransactionManager.StartTransaction

        Using (tr)
            Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
            If Not rat.Has(regAppName) Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord
                ratr.Name = regAppName
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
                tr.Commit()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Adds a line on layer LA.BT to model space, tagged with XData_String under the application
    ''' name XData_DAM.
    ''' </summary>
    Public Sub Add_Line_Xdata_DAM(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal XData_String As String)
        ' A zero-length line is skipped entirely, and no registration takes place.
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using Tran As Transaction = db.TransactionManager.StartTransaction
            Dim Trn_Blo As BlockTable = Tran.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim Trn_Mre As BlockTableRecord = Tran.GetObject(Trn_Blo(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim Anh_Line As Line
            Anh_Line = New Line(New Geometry.Point3d(X1, Y1, 0), New Geometry.Point3d(X2, Y2, 0))
            Anh_Line.SetDatabaseDefaults()
            Anh_Line.Layer = "LA.BT"

            ' Runs while Tran is still open. AddRegAppTableRecord starts its own transaction from
            ' the document's TransactionManager.
            AddRegAppTableRecord(XData_DAM)
            ' The Xdata is a 1001 group holding the application name, followed by a 1000 group
            ' holding the caller's string.
            Dim Xdata_dummy As New ResultBuffer(New TypedValue(1001, XData_DAM), New TypedValue(1000, XData_String))

            Anh_Line.XData = Xdata_dummy
            Trn_Mre.AppendEntity(Anh_Line)
            Tran.AddNewlyCreatedDBObject(Anh_Line, True)
            Tran.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_Line_Xdata_DAM, except the line is tagged under the application name XData_COT.
    ''' </summary>
    Public Sub Add_Line_Xdata_COT(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal XData_String As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using Tran As Transaction = db.TransactionManager.StartTransaction
            Dim Trn_Blo As BlockTable = Tran.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim Trn_Mre As BlockTableRecord = Tran.GetObject(Trn_Blo(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim Anh_Line As Line
            Anh_Line = New Line(New Geometry.Point3d(X1, Y1, 0), New Geometry.Point3d(X2, Y2, 0))
            Anh_Line.SetDatabaseDefaults()
            Anh_Line.Layer = "LA.BT"
            AddRegAppTableRecord(XData_COT)
            Dim Xdata_dummy As New ResultBuffer(New TypedValue(1001, XData_COT), New TypedValue(1000, XData_String))

            Anh_Line.XData = Xdata_dummy
            Trn_Mre.AppendEntity(Anh_Line)
            Tran.AddNewlyCreatedDBObject(Anh_Line, True)
            Tran.Commit()
        End Using
    End Sub
#End Region

End Module
