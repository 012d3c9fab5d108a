' Adds drawing entities to model space of the active AutoCAD document for foundation sheets:
' rotated text, bar marks (a circle plus text), short ticks, elevation marks, pile plan and
' section symbols, and rebar runs. Each drawing routine written here opens its own transaction on
' the active database, appends to model space and commits before returning. Add_Pile_Plan stores
' each pile outline as a named block: it draws loose entities, copies them into a block definition
' with NewBlockTableRecord, erases the loose ones and inserts a reference. The rebar routines
' derive a bar count from span, cover and spacing, then pass corner offsets to shared helpers.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Exception


Partial Module molDRAW_ORG2

    ''' <summary>
    ''' Writes center/middle aligned text at (X, Y), turned 90 degrees, on the text layer, with its
    ''' height taken from caochu_MD and width factor 0.7.
    ''' </summary>
    Sub Add_Text_ST_90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As New DBText()
            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            ' With a non-left alignment AutoCAD places the text by AlignmentPoint rather than
            ' Position, so the text is centered on (X, Y).
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl(SYS_TS_TextStyleSM2))
            acText.Height = caochu_MD()
            acText.TextString = tText
            acText.Layer = LA_TEXT()
            acText.WidthFactor = 0.7
            ' PI/2 radians turns the baseline counterclockwise, so the text reads from bottom to
            ' top.
            acText.Rotation = Math.PI / 2
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub
    Sub Add_SoThep2(ByVal X, ByVal Y, ByVal SoThep)
        Add_Circle2c_ST(X, Y)
        Add_Text_ST(X, Y, SoThep)
    End Sub
    ''' <summary>
    ''' Same as Add_SoThep2 except the mark text is drawn rotated 90 degrees through Add_Text_ST_90.
    ''' </summary>
    Sub Add_SoThep2_90(ByVal X, ByVal Y, ByVal SoThep)
        Add_Circle2c_ST(X, Y)
        Add_Text_ST_90(X, Y, SoThep)
    End Sub

    Sub Add_Stick2(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' A 45-degree diagonal centered on (X, Y) whose ends are offset by 0.32 times the
            ' caochu_MD height on both axes; a height of 2.5 gives ends at ±0.8.
            Dim acEntity As New Line(New Point3d(X - 0.32 * caochu_MD(), Y - 0.32 * caochu_MD(), 0), New Point3d(X + 0.32 * caochu_MD(), Y + 0.32 * caochu_MD(), 0))
            acEntity.SetDatabaseDefaults()
            acEntity.Layer = LA_KHAC()
            ' A fixed color index is set, so the tick does not take its color from the layer.
            acEntity.ColorIndex = 252
            acBlkTblRec.AppendEntity(acEntity)
            acTrans.AddNewlyCreatedDBObject(acEntity, True)

            acTrans.Commit()
        End Using
    End Sub

    'Ghi kich thuoc cos can doi
    Sub Add_CosCD2(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL As Decimal)
        'Ky hieu COS
        Add_CosCD2_Symbol(X, Y)
        'Duong tim den Cos
        Add_Line2(X + 87.5, Y, X + 87.5, Y + 250, LA_KHAC())
        'Duong chi Kich thuoc
        Add_Line2(X + 87.5 - 75, Y + 115, (X + 87.5 - 75) + 350, Y + 115, LA_KHAC())
        'Ghi cao do kich thuoc
        Dim T As String = Str(Math.Round(EL, 3)).Trim
        ' Str puts a leading space before non-negative numbers, which the Trim above removes, and
        ' drops the zero before the point, so 0.5 arrives here as ".5". Positive values gain a "+"
        ' and a restored leading zero, e.g. 0.5 becomes "+0.5" and then "+0.500".
        If EL >= 0 Then
            If EL >= 1 Then
                T = "+" & T
            Else
                If Left(T, 1) = "." Then
                    T = "+0" & T
                End If
            End If
            ' The three padding checks run in order and each one only fires when the point sits at
            ' that distance from the end. 1.2 goes "+1.2", then "+1.200"; 1.25 goes "+1.25", then
            ' "+1.250"; 2 has no point and gets ".000", giving "+2.000".
            If Left(Right(T, 2), 1) = "." Then
                T = T & "00"
            End If
            If Left(Right(T, 3), 1) = "." Then
                T = T & "0"
            End If
            If Left(Right(T, 4), 1) = "." Then
            Else
                T = T & ".000"
            End If
        Else
            ' Negative values get no extra sign. A fraction such as -0.25 comes from Str as "-.25"
            ' and is rebuilt as "-0.25", then padded to "-0.250".
            If EL > -1 Then
                If Left(T, 2) = "-." Then
                    T = "-0" & Right(T, Len(T) - 1)
                End If
            End If
            If Left(Right(T, 2), 1) = "." Then
                T = T & "00"
            End If
            If Left(Right(T, 3), 1) = "." Then
                T = T & "0"
            End If
            If Left(Right(T, 4), 1) = "." Then
            Else
                T = T & ".000"
            End If
        End If
        ' Zero has run through the non-negative branch without gaining a "+" and becomes "0.000".
        ' Here it gets the %%p control code, which AutoCAD shows as a plus/minus sign.
        If EL = 0 Then
            T = "%%p" & T
        End If
        ' The label sits at the right end of the horizontal leader, 20 units above it.
        Add_Text_R_SMText(X + 87.5 - 75 + 350, Y + 115 + 20, T)
    End Sub
    ''' <summary>
    ''' Inserts a reference to the block named BLOCK.COS at (X, Y) on the LA_KHAC layer.
    ''' </summary>
    Sub Add_CosCD2_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            'Symbol
            Dim blockId As ObjectId
            ' The BLOCK.COS definition must already exist in the drawing's block table for this
            ' lookup to succeed.
            blockId = acBlkTbl("BLOCK.COS")
            Dim blockRef As BlockReference = New BlockReference(New Point3d(X, Y, 0), blockId)
            blockRef.Layer = LA_KHAC()
            acBlkTblRec.AppendEntity(blockRef)
            acTrans.AddNewlyCreatedDBObject(blockRef, True)
            acTrans.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' ValidateSymbolName throws on a name that is not allowed. The block record is created with
    ''' bspt as its base point only when the name is new. An existing record is reused, and the
    ''' entities are cloned into it as well.
    ''' </summary>
    Function NewBlockTableRecord(ByVal ids As ObjectIdCollection, ByVal bspt As Point3d, ByVal name As String) As ObjectId
        Dim blkId As ObjectId = ObjectId.Null
        SymbolUtilityServices.ValidateSymbolName(name, False)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable
            blkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            If Not blkTbl.Has(name) Then
                blkTbl.UpgradeOpen()
                Dim blkTblRec As BlockTableRecord = New BlockTableRecord()
                blkTblRec.Name = name
                blkTblRec.Origin = bspt
                blkTbl.Add(blkTblRec)
                trans.AddNewlyCreatedDBObject(blkTblRec, True)
            End If
            blkId = blkTbl.Item(name)
            ' The new record is committed before cloning, so DeepCloneObjects can use it as the
            ' owner of the copies.
            trans.Commit()
        End Using
        Dim mapping As New IdMapping()
        ' The copies go into the block definition and the source entities stay in model space.
        ' Callers that want only the block must erase the originals themselves.
        db.DeepCloneObjects(ids, blkId, mapping, False)
        Return blkId
    End Function
    ''' <summary>
    ''' The block name comes from shape and size, e.g. a square of 300 gives "C300" and any other
    ''' shape gives "D300". Geometry is only built when no block of that name is found, so later
    ''' piles of the same kind reuse the definition.
    ''' </summary>
    Sub Add_Pile_Plan(ByVal X As Decimal, ByVal Y As Decimal, ByVal Size As Integer, ByVal Pile_Shape As Integer)
        Dim t As String
        If Pile_Shape = 1 Then 'hinh vuong
            t = "C" & Size
        Else
            t = "D" & Size
        End If
        Dim Id As ObjectId
        Id = Tbls.Search(HostApplicationServices.WorkingDatabase, t, Tbls.TBType.Block)
        If Id = ObjectId.Null Then
            Dim ents As New ObjectIdCollection
            ' A shape value other than 1 or 2 still takes the "D" name, but only the two axis
            ' lines below are collected.
            Select Case Pile_Shape
                Case 1 'hinh vuong
                    Dim pts As New ArrayList
                    pts.Add(New Point2d(X - Size / 2, Y - Size / 2))
                    pts.Add(New Point2d(X - Size / 2, Y + Size / 2))
                    pts.Add(New Point2d(X + Size / 2, Y + Size / 2))
                    pts.Add(New Point2d(X + Size / 2, Y - Size / 2))
                    pts.Add(New Point2d(X - Size / 2, Y - Size / 2))
                    ents.Add(Add_PLine2c(pts, LA_DUT(), -1))
                Case 2 'hinh tron
                    ents.Add(Add_Circle2c(X, Y, Size / 2, LA_DUT()))
            End Select
            ' The axis lines reach 50 units past the outline on each side, e.g. Size 300 at X=0
            ' runs from -200 to 200.
            ents.Add(Add_Line2(X - Size / 2 - 50, Y, X + Size / 2 + 50, Y, LA_TRUC()))
            ents.Add(Add_Line2(X, Y - Size / 2 - 50, X, Y + Size / 2 + 50, LA_TRUC()))
            ' The base point is the pile center, so inserting at (X, Y) puts the block exactly
            ' over the entities it replaces.
            Id = NewBlockTableRecord(ents, New Point3d(X, Y, 0), t)
            If Id <> ObjectId.Null Then
                Utils.Delete(ents)
            End If
        End If
        If Id <> ObjectId.Null Then
            Add_Block(New Point3d(X, Y, 0), t, -1)
        End If
    End Sub
    ''' <summary>
    ''' Draws the same outline and axes as Add_Pile_Plan, but as loose entities with no block
    ''' definition.
    ''' </summary>
    Sub Add_Pile_Plan_Line(ByVal X As Decimal, ByVal Y As Decimal, ByVal Size As Integer, ByVal Pile_Shape As Integer)
        Select Case Pile_Shape
            Case 1 'hinh vuong
                Dim pts As New ArrayList
                pts.Add(New Point2d(X - Size / 2, Y - Size / 2))
                pts.Add(New Point2d(X - Size / 2, Y + Size / 2))
                pts.Add(New Point2d(X + Size / 2, Y + Size / 2))
                pts.Add(New Point2d(X + Size / 2, Y - Size / 2))
                pts.Add(New Point2d(X - Size / 2, Y - Size / 2))
                Add_PLine2c(pts, LA_DUT(), -1)
            Case 2 'hinh tron
                Add_Circle2c(X, Y, Size / 2, LA_DUT())
        End Select
        Add_Line2(X - Size / 2 - 50, Y, X + Size / 2 + 50, Y, LA_TRUC())
        Add_Line2(X, Y - Size / 2 - 50, X, Y + Size / 2 + 50, LA_TRUC())
    End Sub


    ''' <summary>
    ''' A pile stub in section: a polyline of width Size from Y-100 to Y+100, two splayed lines
    ''' rising 300 from 25 inside the top corners, 100-unit side extensions downward, a vertical
    ''' axis from Y+150 to Y-250, and a break line across at Y-200.
    ''' </summary>
    Sub Add_Pile_Section(ByVal X As Decimal, ByVal Y As Decimal, ByVal Size As Integer)
        Dim X1 As Decimal = X - Size / 2
        Dim X2 As Decimal = X + Size / 2
        Dim pts As New ArrayList
        pts.Add(New Point2d(X1, Y - 100))
        pts.Add(New Point2d(X1, Y + 100))
        pts.Add(New Point2d(X2, Y + 100))
        pts.Add(New Point2d(X2, Y - 100))
        Add_PLine2c(pts, LA_DUT(), -1)

        Add_Line2(X - Size / 2 + 25, Y + 100, X - Size / 2 + 25 - 100, Y + 400, LA_TD())
        Add_Line2(X + Size / 2 - 25, Y + 100, X + Size / 2 - 25 + 100, Y + 400, LA_TD())

        Add_Line2(X - Size / 2, Y - 100, X - Size / 2, Y - 200, LA_BT())
        Add_Line2(X + Size / 2, Y - 100, X + Size / 2, Y - 200, LA_BT())
        Add_Line2(X, Y + 150, X, Y - 250, LA_TRUC())

        Add_BreakLineX2(X - Size / 2, X + Size / 2, Y - 200)
    End Sub
    Sub Add_Rebar_X1(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal, _
                     ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer, _
                     ByVal TenCK As String, ByVal SLCK As Integer)
        ' Bars are spread across Ly minus cover on both sides: Ly=2000, cover 50 and A=200 give
        ' ceiling(9.5)+1 = 11 bars. The run starts at the lower-left corner of the Lx by Ly area.
        Dim N As Double = Math.Ceiling((Ly - 2 * bv_thep_mong) / A) + 1
        AddTH2(X - Lx / 2, Y - Ly / 2, bv_thep_mong, Thep_Cach_Mep_dai, Lx - bv_thep_mong, Thep_Cach_Mep_dai, _
               "T", TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB") 'Add duong 
        Add_text_thep_X(X, Y - Ly / 2 + Thep_Cach_Mep_dai, Fi, A, So_Hieu) ' Add ky hieu thep
    End Sub
    Sub Add_Rebar_Y1(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal, _
                     ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer, _
                     ByVal TenCK As String, ByVal SLCK As Integer)
        ' Y-direction counterpart: the count is taken across Lx, and the label sits at the left
        ' edge, offset inward by Thep_Cach_Mep_dai.
        Dim N As Double = Math.Ceiling((Lx - 2 * bv_thep_mong) / A) + 1
        AddTH2(X - Lx / 2, Y - Ly / 2, Thep_Cach_Mep_dai, bv_thep_mong, Thep_Cach_Mep_dai, Ly - bv_thep_mong, _
               "R", TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB") 'Add duong 
        Add_text_thep_Y(X - Lx / 2 + Thep_Cach_Mep_dai, Y, Fi, A, So_Hieu) ' Add ky hieu thep
    End Sub
    Sub Add_Rebar_X2b(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal,
                     ByVal Fi As Integer, ByVal A As Integer, ByVal M As Integer, ByVal So_Hieu As Integer,
                     ByVal TenCK As String, ByVal SLCK As Integer)
        Dim N As Double = Math.Ceiling((Ly - 2 * bv_thep_mong) / A) + 1
        ' Unlike Add_Rebar_X1, the run starts at the top edge (Y + Ly/2), goes through AddTH9_MOC
        ' with the extra M value on layer LA_TC, and puts its label above that edge.
        AddTH9_MOC(X - Lx / 2, Y + Ly / 2, bv_thep_mong, Thep_Cach_Mep_dai, Lx - bv_thep_mong, Thep_Cach_Mep_dai, M,
                   "T", LA_TC, TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB")
        Add_text_thep_X(X, Y + Ly / 2 + Thep_Cach_Mep_dai, Fi, A, So_Hieu)
    End Sub
    Sub Add_Rebar_Y2b(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal,
                     ByVal Fi As Integer, ByVal A As Integer, ByVal M As Integer, ByVal So_Hieu As Integer,
                     ByVal TenCK As String, ByVal SLCK As Integer)
        Dim N As Double = Math.Ceiling((Lx - 2 * bv_thep_mong) / A) + 1
        ' Starts from the lower-right corner (X + Lx/2) and puts the label beyond the right edge,
        ' mirroring Add_Rebar_Y1.
        AddTH9_MOC(X + Lx / 2, Y - Ly / 2, Thep_Cach_Mep_dai, bv_thep_mong, Thep_Cach_Mep_dai, Ly - bv_thep_mong, M,
                   "R", LA_TC, TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB")
        Add_text_thep_Y(X + Lx / 2 + Thep_Cach_Mep_dai, Y, Fi, A, So_Hieu)
    End Sub

End Module
