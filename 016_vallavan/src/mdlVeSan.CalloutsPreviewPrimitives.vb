' Produces two kinds of section drawing: AutoCAD model-space entities (bar callout leaders,
' elevation marks, right-aligned text) and a GDI+ preview bitmap for the section form. Each
' AutoCAD routine opens, fills and commits its own transaction on the active document, and sizes
' everything from the shared drawing scale and text height globals. The preview path starts at
' GRAPHIC_Draw_Model_SAN. It first has GRAPHIC_Xac_Dinh_Ty_Le_Ve store a pixel scale and origin in
' module globals, and the drawing routines then map model coordinates through GRAPHIC_Doi_Toa_Do_X
' and GRAPHIC_Doi_Toa_Do_Y. Option Strict Off lets Decimal coordinates pass straight into the
' Single parameters of the GDI+ calls.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Partial Module mdlVeSan

    ' Khai norlazo mang

    Sub Add_Chi_Thep_Bottom(ByVal X_SNodeLeft As Decimal, ByVal Y_Border As Decimal, ByVal tBar As DATA_SECTION_BAR_BOTTOM_INFO)
        ' Draws a two-row callout below the section. The first row is a leader to two verticals
        ' C_A apart, labelled with C_SNode's mark and diameter/spacing. The second row is a leader
        ' to one vertical at mid-spacing, labelled with B_BAR's data and ending in a stick mark.
        ' When A_Type is 2, the paired verticals reach Ao1+Ao2 above Y_Border and the single one
        ' reaches Ao1; any other value swaps the two heights.
        Dim Y_Stick As Decimal
        Dim Y_Stick2 As Decimal
        ' SYS_Text_Height is a shared global, so resetting it here also sets the value
        ' Add_Chi_Thep_Top and Add_Text_R_CAODO later read.
        SYS_Text_Height = 2.5
        If tBar.A_Type = 2 Then
            Y_Stick = Y_Border + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
            Y_Stick2 = Y_Border + SYS_GRAPHIC_Ao1
        Else
            Y_Stick = Y_Border + SYS_GRAPHIC_Ao1
            Y_Stick2 = Y_Border + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
        End If

        Dim P1_Y, P2_Y, P1_X As Decimal
        ' Row offsets use the unscaled text height: with 2.5 the first row is 150 units below
        ' Y_Border and the second is 125 further down, 275 below.
        P1_Y = Y_Border - 60 * SYS_Text_Height
        P2_Y = P1_Y - 50 * SYS_Text_Height
        P1_X = X_SNodeLeft - SYS_Section_Text_Ghi_Chu_Thep_Width_Bottom
        ' Each mark circle has a radius of one scaled text height and its centre sits that same
        ' distance left of P1_X, so its right edge meets the start of the leader.
        Add_Circle_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P1_Y, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        Add_Text_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P1_Y, tBar.C_SNode.A_SH.Trim, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        Add_Circle_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P2_Y, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        Add_Text_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P2_Y, tBar.B_BAR.A_SH.Trim, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)

        Dim tStr As String
        ' %%C is AutoCAD's diameter control code, so the label reads diameter, SYS_A_Symbol, then
        ' spacing C_A; it is placed half a note-column width right of P1_X and slightly above the
        ' leader.
        tStr = "%%C" + CType(tBar.C_SNode.B_Fi, String) + SYS_A_Symbol + CType(tBar.C_SNode.C_A, String)
        Add_Text_THEP(P1_X + SYS_Section_Text_Ghi_Chu_Thep_Width_Bottom / 2, P1_Y + 0.8 * SYS_Draw_Scale_SAN_SAN, tStr, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        tStr = "%%C" + CType(tBar.B_BAR.B_Fi, String) + SYS_A_Symbol + CType(tBar.B_BAR.C_A, String)
        Add_Text_THEP(P1_X + SYS_Section_Text_Ghi_Chu_Thep_Width_Bottom / 2, P2_Y + 0.8 * SYS_Draw_Scale_SAN_SAN, tStr, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)

        ' The first leader runs on to X_SNodeLeft + C_A so that both verticals rise from it.
        Add_Line_SAN(P1_X, P1_Y, X_SNodeLeft + tBar.C_SNode.C_A, P1_Y, SYS_L_VTS_CHI)
        Add_Line_SAN(X_SNodeLeft, P1_Y, X_SNodeLeft, Y_Stick, SYS_L_VTS_CHI)
        Add_Line_SAN(X_SNodeLeft + tBar.C_SNode.C_A, P1_Y, X_SNodeLeft + tBar.C_SNode.C_A, Y_Stick, SYS_L_VTS_CHI)
        Add_Line_SAN(P1_X, P2_Y, X_SNodeLeft + tBar.C_SNode.C_A / 2, P2_Y, SYS_L_VTS_CHI)
        Add_Line_SAN(X_SNodeLeft + tBar.C_SNode.C_A / 2, Y_Stick2, X_SNodeLeft + tBar.C_SNode.C_A / 2, P2_Y, SYS_L_VTS_CHI)
        Add_Stick_SAN(X_SNodeLeft + tBar.C_SNode.C_A / 2, Y_Stick2)
    End Sub

    ''' <summary>
    ''' Mirrors Add_Chi_Thep_Bottom for bars above Y_Border, with no type switch: the single
    ''' vertical stops Ao1 below the border and the pair stops Ao1+Ao2 below it. The note column is
    ''' measured from the mid-spacing point rather than from X_SNodeLeft. SYS_Text_Height is not
    ''' reset here, so the offsets follow whatever value the last caller set.
    ''' </summary>
    Sub Add_Chi_Thep_Top(ByVal X_SNodeLeft As Decimal, ByVal Y_Border As Decimal, ByVal tBar As DATA_SECTION_BAR_THEP_MU_INFO)
        Dim Y_Stick, Y_Stick2 As Decimal
        Y_Stick = Y_Border - SYS_GRAPHIC_Ao1 - SYS_GRAPHIC_Ao2
        Y_Stick2 = Y_Border - SYS_GRAPHIC_Ao1

        Dim P1_Y, P2_Y, P1_X As Decimal
        ' With a text height of 2.5 the rows sit 100 and 225 units above Y_Border.
        P1_Y = Y_Border + 40 * SYS_Text_Height
        P2_Y = P1_Y + 50 * SYS_Text_Height
        P1_X = X_SNodeLeft + tBar.B_SNode.C_A / 2 - SYS_Section_Text_Ghi_Chu_Thep_Width_Top
        Add_Circle_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P1_Y, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        Add_Text_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P1_Y, tBar.B_SNode.A_SH.Trim, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        Add_Circle_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P2_Y, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        Add_Text_SOTHEP(P1_X - SYS_Text_Height * SYS_Draw_Scale_SAN_SAN, P2_Y, tBar.A_BAR.A_SH.Trim, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)

        Dim tStr As String
        tStr = "%%C" + CType(tBar.B_SNode.B_Fi, String) + SYS_A_Symbol + CType(tBar.B_SNode.C_A, String)
        Add_Text_THEP(P1_X + SYS_Section_Text_Ghi_Chu_Thep_Width_Top / 2, P1_Y + 0.8 * SYS_Draw_Scale_SAN_SAN, tStr, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)
        tStr = "%%C" + CType(tBar.A_BAR.B_Fi, String) + SYS_A_Symbol + CType(tBar.A_BAR.C_A, String)
        Add_Text_THEP(P1_X + SYS_Section_Text_Ghi_Chu_Thep_Width_Top / 2, P2_Y + 0.8 * SYS_Draw_Scale_SAN_SAN, tStr, SYS_Text_Height * SYS_Draw_Scale_SAN_SAN)

        Add_Line_SAN(P1_X, P1_Y, X_SNodeLeft + tBar.B_SNode.C_A, P1_Y, SYS_L_VTS_CHI)
        Add_Line_SAN(X_SNodeLeft, P1_Y, X_SNodeLeft, Y_Stick, SYS_L_VTS_CHI)
        Add_Line_SAN(X_SNodeLeft + tBar.B_SNode.C_A, P1_Y, X_SNodeLeft + tBar.B_SNode.C_A, Y_Stick, SYS_L_VTS_CHI)
        Add_Line_SAN(P1_X, P2_Y, X_SNodeLeft + tBar.B_SNode.C_A / 2, P2_Y, SYS_L_VTS_CHI)
        Add_Line_SAN(X_SNodeLeft + tBar.B_SNode.C_A / 2, Y_Stick2, X_SNodeLeft + tBar.B_SNode.C_A / 2, P2_Y, SYS_L_VTS_CHI)
        Add_Stick_SAN(X_SNodeLeft + tBar.B_SNode.C_A / 2, Y_Stick2)
    End Sub


    ''' <summary>
    ''' Inserts the BLOCK.COS symbol at (X, Y), draws a vertical stem and a horizontal bar, and
    ''' writes EL rounded to three decimals, right-aligned at the bar's end. Every offset is a
    ''' multiple of the drawing scale s. The stem stands at X + 3.5s and rises 10s. The bar lies at
    ''' Y + 4.6s and spans X + 0.5s to X + 13.9s.
    ''' </summary>
    Sub Add_CosCD_SAN(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL As Decimal)
        SYS_Text_Height = 2.5
        Add_CosCD_SAN_Symbol(X, Y)
        Dim X_Symbol_CosCD As Decimal
        Dim X_Line_CD_Start, X_Line_CD_End, Y_Line_CD As Decimal
        Dim Y_Line_CD_Text As Decimal
        Dim tEL As String
        ' Xac dinh tam thoi cac toa do that de tinh toa do bat dau ghi cac dong text
        X_Symbol_CosCD = X + 3.5 * SYS_Draw_Scale_SAN_SAN
        X_Line_CD_Start = X + 3.5 * SYS_Draw_Scale_SAN_SAN - 3 * SYS_Draw_Scale_SAN_SAN
        X_Line_CD_End = X + 3.5 * SYS_Draw_Scale_SAN_SAN - 3 * SYS_Draw_Scale_SAN_SAN + 13.4 * SYS_Draw_Scale_SAN_SAN
        Y_Line_CD = Y
        Y_Line_CD_Text = Y + 4.6 * SYS_Draw_Scale_SAN_SAN
        'Ve duong xuong xien (Line)
        Dim Y_line_end As Decimal
        Y_line_end = Y + 10 * SYS_Draw_Scale_SAN_SAN
        Add_Line_SAN(X_Symbol_CosCD, Y, X_Symbol_CosCD, Y_line_end, SYS_L_VTS_CHI)
        ' Ve cao do san
        Add_Line_SAN(X_Line_CD_Start, Y_Line_CD_Text, X_Line_CD_End, Y_Line_CD_Text, SYS_L_VTS_CHI)

        ' Str puts a leading space before non-negative numbers and drops the leading zero, so 0.5
        ' becomes ".5" after Trim. The steps below turn it into "+0.500", and 3.25 is padded to
        ' "+3.250".
        tEL = Str(Math.Round(EL, 3)).Trim
        If EL >= 0 Then
            If EL >= 1 Then tEL = "+" + tEL Else If tEL.Left(1) = "." Then tEL = "+0" + tEL
            If tEL.Right(2).Left(1) = "." Then tEL = tEL + "00"
            If tEL.Right(3).Left(1) = "." Then tEL = tEL + "0"
            If tEL.Right(4).Left(1) <> "." Then tEL = tEL + ".000"
        Else
            ' Negatives keep their sign from Str: -0.5 arrives as "-.5", becomes "-0.5", then
            ' "-0.500" after padding, with no "+" added.
            If EL > -1 Then If tEL.Left(2) = "-." Then tEL = "-0" + tEL.Right(Len(tEL) - 1)

            If tEL.Right(2).Left(1) = "." Then tEL = tEL + "00"
            If tEL.Right(3).Left(1) = "." Then tEL = tEL + "0"
            If tEL.Right(4).Left(1) <> "." Then tEL = tEL + ".000"
        End If
        ' %%p is AutoCAD's plus/minus control code, marking the zero elevation.
        If EL = 0 Then
            tEL = "%%p" + tEL
        End If
        Add_Text_R_CAODO(X_Line_CD_End, Y_Line_CD_Text + 0.8 * SYS_Draw_Scale_SAN_SAN * SYS_Text_Height, tEL)
    End Sub

    ''' <summary>
    ''' Needs a block named BLOCK.COS in the drawing's block table, since the indexer lookup fails
    ''' without it. The uniform scale factor is the drawing scale over 25; for example, 100 gives 4.
    ''' </summary>
    Sub Add_CosCD_SAN_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acadApp As Document = Application.DocumentManager.MdiActiveDocument
        Dim acadDoc As Database = acadApp.Database

        Using acTrans As Transaction = acadDoc.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acadDoc.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim blockID As ObjectId = acBlkTbl("BLOCK.COS")
            Dim acBlkRef As BlockReference
            acBlkRef = New BlockReference(New Point3d(X, Y, 0), blockID)
            acBlkRef.Layer = SYS_L_VTS_CHI
            acBlkRef.ScaleFactors = New Scale3d(SYS_Draw_Scale_SAN_SAN / 25, SYS_Draw_Scale_SAN_SAN / 25, SYS_Draw_Scale_SAN_SAN / 25)

            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' With right alignment, AlignmentPoint is the anchor, so X is where the text ends. The STEXT
    ''' style must exist in the text style table. Height is the current SYS_Text_Height times the
    ''' drawing scale, with a 0.7 width factor, on layer SYS_L_VTS_TEXT.
    ''' </summary>
    Sub Add_Text_R_CAODO(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)

        Dim acadApp As Document = Application.DocumentManager.MdiActiveDocument
        Dim acadDoc As Database = acadApp.Database
        Using acTrans As Transaction = acadDoc.TransactionManager.StartTransaction
            ' moi bien dieu hanh can thiet luc nay:
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acadDoc.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acadDoc.TextStyleTableId, OpenMode.ForRead)
            ' them 1 van ban can phai
            Dim acText As New DBText

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextRight
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE_SAN(acText, acTextStyleTbl("STEXT"))
            acText.Height = SYS_Text_Height * SYS_Draw_Scale_SAN_SAN
            acText.TextString = tText
            acText.WidthFactor = 0.7

            acText.Layer = SYS_L_VTS_TEXT
            acBlkTblRec.AppendEntity(acText)
            ' xac nhan giao tac voi dien bien:

            acTrans.AddNewlyCreatedDBObject(acText, True)
            ' cam ket cac thay doi:
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns every layer name in layer table enumeration order as an untyped ArrayList. The
    ''' transaction only reads, so it is disposed without a commit.
    ''' </summary>
    Function Return_LayerName_Array() As ArrayList
        Dim acArray As New ArrayList
        Dim acadApp As Document = Application.DocumentManager.MdiActiveDocument
        Dim acadDoc As Database = acadApp.Database
        Dim acLyrTbl As LayerTable
        Dim acLyrTblRec As LayerTableRecord
        Dim strLayerName As String

        Using acTrans As Transaction = acadDoc.TransactionManager.StartTransaction()

            acLyrTbl = CType(acTrans.GetObject(acadDoc.LayerTableId, OpenMode.ForRead), LayerTable)

            strLayerName = ""

            ' Step through the Layer table
            For Each acObjId As ObjectId In acLyrTbl
                acLyrTblRec = CType(acTrans.GetObject(acObjId, OpenMode.ForRead), LayerTableRecord)
                ' Add the name of the layer we find in the Layer table
                acArray.Add(acLyrTblRec.Name)
            Next
        End Using
        Return acArray
    End Function


    ''' <summary>
    ''' Selects the first item equal to tItem, using a late-bound comparison between the Object item
    ''' and the string under Option Strict Off. If no item matches, the current selection stays
    ''' unchanged.
    ''' </summary>
    Sub Form_Select_Combo_by_Item_SAN(ByVal cboCombo As ComboBox, ByVal tItem As String)
        Dim i As Integer
        With cboCombo
            For i = 0 To .Items.Count - 1
                If .Items.Item(i) = tItem Then
                    .SelectedIndex = i
                    Exit For
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sets the preview scale and origin globals so the section fits bm, with 50-pixel margins left
    ''' and right and 80 pixels of vertical slack. The horizontal extent runs from the smaller first
    ''' coordinate of borders and axes to the larger last one, which relies on both 1-based lists
    ''' being ascending. Example: an 800x400 bitmap, extent 7000 and one span with top 0 and
    ''' thickness 200 give a model Y range of 0 to -300. The candidate scales are 700/7000 = 0.1 and
    ''' 320/300, so the scale is 0.1.
    ''' </summary>
    Sub GRAPHIC_Xac_Dinh_Ty_Le_Ve(ByRef bm As System.Drawing.Bitmap)
        Dim Draw_Vung_Ve_XMax As Decimal
        Dim Draw_Vung_Ve_YMax As Decimal
        Dim Draw_Vung_Ve_Xsize As Decimal

        Draw_Vung_Ve_XMax = CType(bm.Width, Decimal)
        Draw_Vung_Ve_YMax = CType(bm.Height, Decimal)

        '---------Tim Ty le hinh ve theo truc X----------------
        If Data_Section_Axis_Num > 0 And Data_Section_Border_Num > 0 Then
            Draw_Vung_Ve_Xsize = (Math.Max(Data_Section_Border_List(Data_Section_Border_Num).A_Toa_Do, Data_Section_Axis_List(Data_Section_Axis_Num).A_Toa_Do) - Math.Min(Data_Section_Border_List(1).A_Toa_Do, Data_Section_Axis_List(1).A_Toa_Do))
        Else
            If Data_Section_Axis_Num > 0 Then
                Draw_Vung_Ve_Xsize = (Data_Section_Axis_List(Data_Section_Axis_Num).A_Toa_Do - Data_Section_Axis_List(1).A_Toa_Do)
            Else
                If Data_Section_Border_Num > 0 Then
                    Draw_Vung_Ve_Xsize = (Data_Section_Border_List(Data_Section_Border_Num).A_Toa_Do - Data_Section_Border_List(1).A_Toa_Do)
                Else
                    ' With neither axes nor borders the scale falls back to 1 and the origin
                    ' globals keep their previous values.
                    SYS_GRAPHIC_Draw_Scale_SAN_SAN = 1
                    Exit Sub
                End If
            End If
        End If
        '---------Tim Ty le hinh ve theo truc Y----------------
        Dim Draw_Vung_Ve_So_X_SAN As Decimal = 50 ' Chieu rong vung de in so vao vung ve
        Dim Draw_Vung_Ve_So_Y As Decimal = 20 ' Chieu cao Vung de in so vao vung ve

        Dim Draw_Vung_Ve_Y_Max, Draw_Vung_Ve_Y_Min As Decimal
        Dim I As Integer
        '' Tinh toan toa do Y_max_SAN, Y_Min
        Draw_Vung_Ve_Y_Max = Data_Section_Span_List(1).A_GEO.B_Dy
        Draw_Vung_Ve_Y_Min = Data_Section_Span_List(1).A_GEO.B_Dy - Data_Section_Span_List(1).A_GEO.A_Thick
        For I = 1 To Data_Section_Span_Num
            If Draw_Vung_Ve_Y_Max < Data_Section_Span_List(I).A_GEO.B_Dy Then Draw_Vung_Ve_Y_Max = Data_Section_Span_List(I).A_GEO.B_Dy
            If Draw_Vung_Ve_Y_Min > Data_Section_Span_List(I).A_GEO.B_Dy - Data_Section_Span_List(I).A_GEO.A_Thick - 100 Then Draw_Vung_Ve_Y_Min = Data_Section_Span_List(I).A_GEO.B_Dy - Data_Section_Span_List(I).A_GEO.A_Thick - 100
        Next
        ' Stops an all-zero range from giving a zero divisor in the vertical fit below.
        If Draw_Vung_Ve_Y_Max = 0 And Draw_Vung_Ve_Y_Min = 0 Then Draw_Vung_Ve_Y_Min = -100

        ' xac dinh ty le ve
        If Draw_Vung_Ve_Xsize = 0 Then
            SYS_GRAPHIC_Draw_Scale_SAN_SAN = (Draw_Vung_Ve_YMax - 4 * Draw_Vung_Ve_So_Y) / Math.Abs(Draw_Vung_Ve_Y_Max - Draw_Vung_Ve_Y_Min)
        Else
            SYS_GRAPHIC_Draw_Scale_SAN_SAN = Math.Min((Draw_Vung_Ve_XMax - 2 * Draw_Vung_Ve_So_X_SAN) / Draw_Vung_Ve_Xsize, (Draw_Vung_Ve_YMax - 4 * Draw_Vung_Ve_So_Y) / Math.Abs(Draw_Vung_Ve_Y_Max - Draw_Vung_Ve_Y_Min))
        End If


        If Data_Section_Axis_Num > 0 And Data_Section_Border_Num > 0 Then
            SYS_GRAPHIC_Draw_Xo_SAN = Draw_Vung_Ve_So_X_SAN - Math.Min(Data_Section_Border_List(1).A_Toa_Do, Data_Section_Axis_List(1).A_Toa_Do) * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        Else
            If Data_Section_Axis_Num > 0 Then
                SYS_GRAPHIC_Draw_Xo_SAN = Draw_Vung_Ve_So_X_SAN - Data_Section_Axis_List(1).A_Toa_Do * SYS_GRAPHIC_Draw_Scale_SAN_SAN
            Else
                SYS_GRAPHIC_Draw_Xo_SAN = Draw_Vung_Ve_So_X_SAN - Data_Section_Border_List(1).A_Toa_Do * SYS_GRAPHIC_Draw_Scale_SAN_SAN
            End If
        End If
        ' Places the middle of the model Y range at half the bitmap height. In the example, Yo =
        ' 200 + (-300 + 0) × 0.1 / 2 = 185, so model 0 maps to pixel 185 and -300 maps to 215.
        SYS_GRAPHIC_Draw_Yo_SAN = bm.Height / 2 + (Draw_Vung_Ve_Y_Min + Draw_Vung_Ve_Y_Max) * SYS_GRAPHIC_Draw_Scale_SAN_SAN / 2
        ' Ymax is the pixel of the lowest model point minus 20, and Ymin is the pixel of the
        ' highest point plus 20; in the example these are 195 and 205.
        SYS_GRAPHIC_Draw_Ymax = SYS_GRAPHIC_Draw_Yo_SAN - Draw_Vung_Ve_Y_Min * SYS_GRAPHIC_Draw_Scale_SAN_SAN - Draw_Vung_Ve_So_Y
        SYS_GRAPHIC_Draw_Ymin = SYS_GRAPHIC_Draw_Yo_SAN - Draw_Vung_Ve_Y_Max * SYS_GRAPHIC_Draw_Scale_SAN_SAN + Draw_Vung_Ve_So_Y
    End Sub

    ''' <summary>
    ''' Converts model X to pixels as origin plus scaled coordinate; the result is meaningful only
    ''' after GRAPHIC_Xac_Dinh_Ty_Le_Ve has run.
    ''' </summary>
    Function GRAPHIC_Doi_Toa_Do_X(ByVal X As Decimal) As Decimal
        Return SYS_GRAPHIC_Draw_Xo_SAN + X * SYS_GRAPHIC_Draw_Scale_SAN_SAN
    End Function

    ''' <summary>
    ''' Y is subtracted because bitmap rows grow downward while model Y grows upward.
    ''' </summary>
    Function GRAPHIC_Doi_Toa_Do_Y(ByVal Y As Decimal) As Decimal
        Return SYS_GRAPHIC_Draw_Yo_SAN - Y * SYS_GRAPHIC_Draw_Scale_SAN_SAN
    End Function

    ''' <summary>
    ''' Each primitive opens its own Graphics on the bitmap and disposes it, so callers never hold a
    ''' drawing surface; coordinates are already pixels.
    ''' </summary>
    Sub GRAPHIC_Add_Line_SAN(ByRef bm As System.Drawing.Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
        Dim gp As Graphics
        gp = Graphics.FromImage(bm)
        gp.DrawLine(tPen, X1, Y1, X2, Y2)
        gp.Dispose()
    End Sub

    Sub GRAPHIC_Add_Rectangule(ByRef bm As Bitmap, ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tPen As Pen)
        Dim gp As Graphics
        gp = Graphics.FromImage(bm)
        ' DrawRectangle needs a top-left corner and a non-negative size, so the corners are
        ' normalised first and callers may pass them in any order.
        gp.DrawRectangle(tPen, Math.Min(X1, X2), Math.Min(Y1, Y2), Math.Abs(X1 - X2), Math.Abs(Y1 - Y2))
        gp.Dispose()

    End Sub

    ''' <summary>
    ''' Draws white 12-point Arial text, with X and Y giving the top-left of the text box.
    ''' </summary>
    Sub GRAPHIC_Add_Text(ByRef bm As Bitmap, ByVal tText As String, ByVal X As Decimal, ByVal Y As Decimal)
        Dim font As New Font("Arial", 12)
        Dim g As Graphics
        g = Graphics.FromImage(bm)
        g.DrawString(tText, font, Brushes.White, X, Y)        ' write text
        g.Dispose()
        font.Dispose()
    End Sub

    Sub GRAPHIC_Add_Axis_Label(ByRef bm As Bitmap, ByVal X As Decimal, ByVal Y As Decimal, ByVal tLabel As String)
        Dim g As Graphics
        g = Graphics.FromImage(bm)
        ' Draws a filled black 30-pixel disc with a blue outline centred on (X, Y), and offsets
        ' the label up and left so it sits roughly in the middle.
        g.FillEllipse(Brushes.Black, X - 15, Y - 15, 30, 30)
        g.DrawEllipse(Pens.Blue, X - 15, Y - 15, 30, 30)
        g.Dispose()
        GRAPHIC_Add_Text(bm, tLabel, X - 7, Y - 10)
    End Sub

    Sub GRAPHIC_Add_Circle(ByVal bm As Bitmap, ByVal Center_X As Decimal, ByVal Center_Y As Decimal, ByVal R As Decimal, ByVal tPen As Pen)
        Dim gp As Graphics
        gp = Graphics.FromImage(bm)
        gp.DrawEllipse(tPen, Center_X - R, Center_Y - R, 2 * R, 2 * R)
        gp.Dispose()
    End Sub

    ''' <summary>
    ''' The radius is 10 model units converted to pixels, so the node marker grows and shrinks with
    ''' the preview scale.
    ''' </summary>
    Sub GRAPHIC_Add_SNode_SAN(ByVal bm As System.Drawing.Bitmap, ByVal Center_X As Decimal, ByVal Center_Y As Decimal)
        Dim R As Decimal
        R = 10 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
        GRAPHIC_Add_Circle(bm, Center_X, Center_Y, R, Pens.Red)
    End Sub

    ''' <summary>
    ''' Replaces the picture box image with a blank bitmap of the control's current size.
    ''' </summary>
    Sub GRAPHIC_Clear_Pic(ByVal pic As System.Windows.Forms.PictureBox)
        Dim i_X_Max, j_Y_Max As Integer
        Dim bm As Bitmap
        i_X_Max = pic.Width
        j_Y_Max = pic.Height
        bm = New Bitmap(i_X_Max, j_Y_Max)
        pic.Image = bm
    End Sub

    ''' <summary>
    ''' Builds a fresh bitmap at picModel's size and fixes the scale first, because every later
    ''' drawer maps coordinates through the globals it sets. It then draws axes, spans and supports,
    ''' and adds the bar layers only when SYS_FORM_SECTION_PAR_TAB is 2. The bitmap is shown only
    ''' after all drawing succeeds; any exception is swallowed and the previous image stays visible.
    ''' </summary>
    Sub GRAPHIC_Draw_Model_SAN()
        Try
            Dim i_X_Max, j_Y_Max As Integer
            Dim bm As Bitmap
            i_X_Max = frmDrawSection1.picModel.Width
            j_Y_Max = frmDrawSection1.picModel.Height
            bm = New Bitmap(i_X_Max, j_Y_Max)

            GRAPHIC_Xac_Dinh_Ty_Le_Ve(bm)
            GRAPHIC_Draw_Axis_Ex(bm)
            GRAPHIC_Draw_Span_Ex(bm)
            GRAPHIC_Draw_Support_Ex(bm)
            If SYS_FORM_SECTION_PAR_TAB = 2 Then ' Thep
                GRAPHIC_Draw_Span_Bar_Ex(bm)
                GRAPHIC_Draw_Support_Bar_Ex(bm)
            End If
            '==========================================================================
            frmDrawSection1.picModel.Image = bm
        Catch ex As Exception
        End Try

    End Sub

End Module
