' Adds drawing entities to the model space of the active AutoCAD document: single-line text in
' several alignments, a rectangle of four lines filled with a concrete hatch, circles, and a
' horizontal dimension. Every routine starts its own transaction on the active database. It opens
' the block table for read and model space for write, builds its entities, appends each one,
' registers it with the transaction and commits. Heights, layers and style names come from outside
' helpers and values such as caochu_MD, LA_TEXT and SYS_TS_TextStyleSM2, so no state passes
' between calls and they can be made in any order. The two functions that return an ObjectId hand
' back the id that AppendEntity assigned.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Partial Module molDRAW_ORG2
#Region "*************** TEXT ************"

    ''' <summary>
    ''' Right-justified small text: with TextRight, the point (X,Y) marks where the string ends, so
    ''' longer strings extend further to the left.
    ''' </summary>
    Public Sub Add_Text_R_SMText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acStyleRecord As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim Dtext As New DBText
            ' Defaults are applied first so that the explicit property assignments below override
            ' the current drawing settings rather than being overwritten by them.
            Dtext.SetDatabaseDefaults()
            Dtext.HorizontalMode = TextHorizontalMode.TextRight
            ' For any justification other than left, AutoCAD places the text from AlignmentPoint,
            ' not Position, so this is the point that counts here.
            Dtext.AlignmentPoint = New Point3d(X, Y, 0)
            ' The style table indexer throws if the style name is not defined in the drawing; the
            ' Using block then disposes the transaction without committing, so nothing is added.
            SET_TEXT_STYLE2(Dtext, acStyleRecord(SYS_TS_TextStyleSM2))
            Dtext.Height = caochu_MD()
            Dtext.TextString = tText
            ' A width factor of 0.7 narrows every character to 70% of the width the style defines.
            Dtext.WidthFactor = 0.7
            Dtext.Layer = LA_TEXT()
            acBlkTblRec.AppendEntity(Dtext)
            ' AppendEntity puts the text in model space, and this call hands ownership of the new
            ' object to the transaction; both are needed before Commit.
            acTrans.AddNewlyCreatedDBObject(Dtext, True)
            ' Without Commit, disposing the transaction aborts it and the new entity is discarded.
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as the right-justified routine except that TextCenter puts the midpoint of the baseline
    ''' at (X,Y).
    ''' </summary>
    Public Sub Add_Text_M_SMText2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acStyleRecord As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim Dtext As New DBText
            Dtext.SetDatabaseDefaults()
            Dtext.HorizontalMode = TextHorizontalMode.TextCenter
            Dtext.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(Dtext, acStyleRecord(SYS_TS_TextStyleSM2))
            Dtext.Height = caochu_MD()
            Dtext.TextString = tText
            Dtext.WidthFactor = 0.7
            Dtext.Layer = LA_TEXT()
            acBlkTblRec.AppendEntity(Dtext)
            acTrans.AddNewlyCreatedDBObject(Dtext, True)
            acTrans.Commit()
        End Using
    End Sub
    Public Sub Add_Text_M_SMText2_90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acStyleRecord As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim Dtext As New DBText
            Dtext.SetDatabaseDefaults()
            Dtext.HorizontalMode = TextHorizontalMode.TextCenter
            Dtext.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(Dtext, acStyleRecord(SYS_TS_TextStyleSM2))
            Dtext.Height = caochu_MD()
            Dtext.TextString = tText
            Dtext.WidthFactor = 0.7
            Dtext.Layer = LA_TEXT()
            ' Rotation is in radians, so PI/2 turns the text 90 degrees counterclockwise; it reads
            ' bottom to top and stays centered on (X,Y).
            Dtext.Rotation = Math.PI / 2
            acBlkTblRec.AppendEntity(Dtext)
            acTrans.AddNewlyCreatedDBObject(Dtext, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Centered text in the big style with a caller-chosen layer and height, and a fixed color
    ''' index of 60 that overrides the layer color. Any extra arguments become extended data: the
    ''' first is turned into a string and the rest are passed on as an array.
    ''' </summary>
    Public Function Add_Text_M_BIGText_with_Layer_WFactor2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String, ByVal Htext As Double, ByVal ParamArray objs() As Object) As ObjectId
        Dim dbid As ObjectId = ObjectId.Null

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acStyleRecord As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim Dtext As New DBText
            Dtext.SetDatabaseDefaults()
            Dtext.HorizontalMode = TextHorizontalMode.TextCenter
            Dtext.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(Dtext, acStyleRecord(SYS_TS_TextStyleBIG2))
            Dtext.Height = Htext
            Dtext.TextString = tText
            Dtext.WidthFactor = 0.85
            Dtext.Layer = tLayer
            Dtext.ColorIndex = 60


            dbid = acBlkTblRec.AppendEntity(Dtext)
            ' Example: objs = {"APP", 5, "x"} calls AddXdata(Dtext, "APP", {5, "x"}). Calling with
            ' no extra arguments gives an empty array, and passing Nothing explicitly gives
            ' Nothing, so both skip the call.
            If objs IsNot Nothing AndAlso objs.Count > 0 Then Call Xdatas.AddXdata(Dtext, objs.First.ToString, objs.Skip(1).ToArray)

            acTrans.AddNewlyCreatedDBObject(Dtext, True)
            acTrans.Commit()
        End Using
        ' The ObjectId stays valid after the transaction ends and can be opened again in a later
        ' transaction. If an exception is thrown earlier, it propagates and nothing is returned.
        Return dbid
    End Function

    ''' <summary>
    ''' Medium text: uses the big style with width factor 0.85, at a height 30 units above
    ''' caochu_MD(). For example, 250 becomes 280.
    ''' </summary>
    Public Sub Add_Text_M_MIDText2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acStyleRecord As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim Dtext As New DBText
            Dtext.SetDatabaseDefaults()
            Dtext.HorizontalMode = TextHorizontalMode.TextCenter
            Dtext.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(Dtext, acStyleRecord(SYS_TS_TextStyleBIG2))
            Dtext.Height = caochu_MD() + 30
            Dtext.TextString = tText
            Dtext.WidthFactor = 0.85
            Dtext.Layer = LA_TEXT()
            Dtext.ColorIndex = 60
            acBlkTblRec.AppendEntity(Dtext)
            acTrans.AddNewlyCreatedDBObject(Dtext, True)
            acTrans.Commit()
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' The parameters are untyped, so they are converted to Double when each Point3d is built. The
    ''' corners (X1,Y1), (X2,Y1), (X2,Y2) and (X1,Y2) are joined in the order bottom, right, top,
    ''' left. For example, 0,0,100,50 gives a 100 by 50 box, which is then filled with the AR-CONC
    ''' pattern.
    ''' </summary>
    Public Sub Add_Betong_Lot(ByVal X1, ByVal Y1, ByVal X2, ByVal Y2)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acBlockTable As BlockTable
        Dim acBlockTableRecord As BlockTableRecord
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            acBlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            acBlockTableRecord = acTrans.GetObject(acBlockTable.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acLine As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y1, 0))
            acLine.SetDatabaseDefaults()
            acLine.Layer = LA_BT()
            acBlockTableRecord.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim acLine2 As New Line(New Point3d(X2, Y1, 0), New Point3d(X2, Y2, 0))
            acLine2.SetDatabaseDefaults()
            acLine2.Layer = LA_BT()
            acBlockTableRecord.AppendEntity(acLine2)
            acTrans.AddNewlyCreatedDBObject(acLine2, True)

            Dim acLine3 As New Line(New Point3d(X1, Y2, 0), New Point3d(X2, Y2, 0))
            acLine3.SetDatabaseDefaults()
            acLine3.Layer = LA_BT()
            acBlockTableRecord.AppendEntity(acLine3)
            acTrans.AddNewlyCreatedDBObject(acLine3, True)

            Dim Line4 As New Line(New Point3d(X1, Y1, 0), New Point3d(X1, Y2, 0))
            Line4.SetDatabaseDefaults()
            Line4.Layer = LA_BT()
            acBlockTableRecord.AppendEntity(Line4)
            acTrans.AddNewlyCreatedDBObject(Line4, True)

            ' The ids are read only after AppendEntity, because a line has no ObjectId until it is
            ' in the database.
            Dim acIds As New ObjectIdCollection
            acIds.Add(acLine.ObjectId)
            acIds.Add(acLine2.ObjectId)
            acIds.Add(acLine3.ObjectId)
            acIds.Add(Line4.ObjectId)

            Dim acHatch As New Hatch
            ' The hatch is made database-resident before the associative flag and loop are set,
            ' because associativity links the hatch to boundary objects that are already in the
            ' database.
            acBlockTableRecord.AppendEntity(acHatch)
            acTrans.AddNewlyCreatedDBObject(acHatch, True)

            acHatch.SetDatabaseDefaults()

            '--- set hatch pattern style
            acHatch.SetHatchPattern(HatchPatternType.PreDefined, "AR-CONC")
            acHatch.PatternScale = hatch_bt_MD()
            ' The pattern is set again with its own type and name so that the new PatternScale
            ' takes effect in the pattern geometry.
            acHatch.SetHatchPattern(acHatch.PatternType, acHatch.PatternName)
            acHatch.Associative = True

            ' The four lines meet end to end and form a closed outer boundary; because the hatch
            ' is associative, it follows later edits to those lines.
            acHatch.AppendLoop(HatchLoopTypes.Outermost, acIds)
            ' Computes the fill from the loop just added; without this step the hatch has no
            ' evaluated geometry.
            acHatch.EvaluateHatch(True)
            ' The fill goes on a different layer from the boundary lines, which stay on LA_BT().
            acHatch.Layer = LA_KHAC()

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Circle centered at (X,Y) with radius R on the given layer; the Decimal inputs are converted
    ''' to Double. Returns the id from AppendEntity.
    ''' </summary>
    Public Function Add_Circle2c(ByVal X As Decimal, ByVal Y As Decimal, ByVal R As Decimal, ByVal tLayer As String) As ObjectId
        Dim dbid As ObjectId = ObjectId.Null
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acCircle As New Circle
            acCircle.SetDatabaseDefaults()
            acCircle.Center = New Point3d(X, Y, 0)
            acCircle.Radius = R
            acCircle.Layer = tLayer
            dbid = acBlkTblRec.AppendEntity(acCircle)
            acTrans.AddNewlyCreatedDBObject(acCircle, True)
            acTrans.Commit()
        End Using
        Return dbid
    End Function

    ''' <summary>
    ''' Same as Add_Circle2c, but it also sets an ACI color index that overrides the layer color,
    ''' and it returns no id.
    ''' </summary>
    Public Sub Add_Circle2c_with_Color(ByVal X As Decimal, ByVal Y As Decimal, ByVal R As Decimal, ByVal tLayer As String, ByVal Color_ID As Integer)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acCircle As New Circle
            acCircle.SetDatabaseDefaults()
            acCircle.Center = New Point3d(X, Y, 0)
            acCircle.Radius = R
            acCircle.Layer = tLayer
            acCircle.ColorIndex = Color_ID
            acBlkTblRec.AppendEntity(acCircle)
            acTrans.AddNewlyCreatedDBObject(acCircle, True)
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Horizontal dimension measuring |X2−X1| between two points at height Y, with the dimension
    ''' line DY above them (below if DY is negative). Example: X1=0, X2=1200, Y=0, DY=500 measures
    ''' 1200, with the line at Y=500.
    ''' </summary>
    Public Sub Add_DimX2(ByVal X1, ByVal X2, ByVal Y, ByVal DY)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Equal X values would give a zero-length dimension, so the routine returns before opening
        ' any transaction.
        If X1 = X2 Then Exit Sub
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acStyleRecord As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim Dimen As New RotatedDimension()
            Dimen.SetDatabaseDefaults()
            Dimen.XLine1Point = New Point3d(X1, Y, 0)
            Dimen.XLine2Point = New Point3d(X2, Y, 0)
            Dimen.Rotation = 0
            ' With Rotation 0, only the Y of this point sets where the dimension line sits; its X
            ' just needs to lie on that line.
            Dimen.DimLinePoint = New Point3d(X2, Y + DY, 0)
            ' The style name joins SYS_DIMSTYLE_SXC with the result of sys_TyLe(). If that style
            ' is not in the table, the indexer throws and nothing is committed.
            Dimen.DimensionStyle = acStyleRecord(SYS_DIMSTYLE_SXC & sys_TyLe())
            Dimen.Layer = LA_DIM()
            acBlkTblRec.AppendEntity(Dimen)
            acTrans.AddNewlyCreatedDBObject(Dimen, True)
            acTrans.Commit()
        End Using
    End Sub

End Module
