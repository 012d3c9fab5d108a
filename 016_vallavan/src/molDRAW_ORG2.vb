' Prompts the AutoCAD user for points and adds lines, polylines, block references, break-line
' symbols and single-line text to model space of the active drawing. Each drawing routine opens
' its own transaction on the active document's database. It opens the block table for read and
' model space for write, builds one entity, appends it, registers it with the transaction and
' commits, so each call stands alone and callers can use them in any order. The point prompts
' report a cancel through the shared flag SYS_GET_OUT2, which the caller has to check after each
' prompt. Break-line and text sizes come from caochu_MD, and layers from LA_BT and LA_TEXT.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms

Partial Module molDRAW_ORG2
    Public Thep_Cach_Mep_dai As Integer = 175
    ''' <summary>
    ''' The parameters are untyped, so both property names are resolved at run time by late binding.
    ''' If assigning TextStyle throws for any reason, the same style id is assigned to TextStyleID
    ''' instead. An exception from that second assignment goes back to the caller.
    ''' </summary>
    Public Sub SET_TEXT_STYLE2(acText, TextTypeTable)  'kiem tra phien ban autocad, set TextStyle
        Try
            acText.TextStyle = TextTypeTable
        Catch ex As System.Exception
            acText.TextStyleID = TextTypeTable
        End Try
    End Sub
    ''' <summary>
    ''' On Cancel it sets SYS_GET_OUT2 to True and returns vPoint unassigned, which is the default
    ''' Point3d at the origin. Every other status, not only OK, clears the flag and returns the
    ''' prompt's Value.
    ''' </summary>
    Public Function Get_Point2(tText) As Point3d
        Dim vPoint As Point3d
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim rPPRes As PromptPointResult
        Dim acPPOpts As New PromptPointOptions("")
        ' The leading vbLf starts the prompt on a fresh command-line row.
        acPPOpts.Message = vbLf & tText
        rPPRes = acDoc.Editor.GetPoint(acPPOpts)
        ' Value is read before the status is checked, but it is only used in the non-cancel
        ' branch.
        Dim v As Point3d = rPPRes.Value
        If rPPRes.Status = PromptStatus.Cancel Then
            SYS_GET_OUT2 = True
        Else
            SYS_GET_OUT2 = False
            vPoint = v
        End If
        Return vPoint
    End Function
    ''' <summary>
    ''' Collects picked points as boxed Point3d values until the user presses Enter. For example,
    ''' two picks and then Enter return a list of 2 with the flag False. Two picks and then Esc
    ''' return the same 2 points with the flag True, so the caller must check the flag to tell the
    ''' two cases apart.
    ''' </summary>
    Public Function Get_Point2_Array2(tText As String) As ArrayList
        Dim Arr_Point As New ArrayList
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        'Start the loop
        Dim acPPOpts As New PromptPointOptions("")
        acPPOpts.Message = vbLf & tText
        ' AllowNone makes a bare Enter return PromptStatus.None, which is the only way out of the
        ' loop other than Cancel. Without it, Enter could not end the input.
        acPPOpts.AllowNone = True
        Dim rPPRes As PromptPointResult = acDoc.Editor.GetPoint(acPPOpts)
        Do While rPPRes.Status <> PromptStatus.None
            Dim v As Point3d = rPPRes.Value
            'We need to get another point so we must
            'redefine the object we use to collate
            'the input from the user
            If rPPRes.Status = PromptStatus.Cancel Then
                SYS_GET_OUT2 = True
                Return Arr_Point
            End If
            Arr_Point.Add(v)
            ' The same options object is reused, so every further pick shows the same message.
            rPPRes = acDoc.Editor.GetPoint(acPPOpts)
        Loop
        SYS_GET_OUT2 = False
        Return Arr_Point
    End Function
    '--- Add Line
    Public Function Add_Line2(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, tLayer As String) As ObjectId
        ' Returns ObjectId.Null when both endpoints match, for example (5,5)-(5,5), without
        ' starting a transaction. Otherwise it returns the id of the new line at Z = 0 on layer
        ' tLayer.
        Dim L As ObjectId = ObjectId.Null
        If X1 = X2 And Y1 = Y2 Then Return L
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acLine As Line
            acLine = New Line(New Point3d(System.Convert.ToDouble(X1), System.Convert.ToDouble(Y1), 0), New Point3d(System.Convert.ToDouble(X2), System.Convert.ToDouble(Y2), 0))
            ' Database defaults are applied first, so the explicit layer set next overrides the
            ' default layer.
            acLine.SetDatabaseDefaults()
            acLine.Layer = tLayer
            L = acBlkTblRec.AppendEntity(acLine)
            ' Registering the new line with the transaction means it is saved by Commit together
            ' with the rest of the transaction.
            acTrans.AddNewlyCreatedDBObject(acLine, True)
            acTrans.Commit()
        End Using
        Return L
    End Function
    ''' <summary>
    ''' Works like Add_Line2 but also sets an explicit colour index, and it returns no id. A
    ''' zero-length request simply does nothing.
    ''' </summary>
    Public Sub Add_Line2_with_Layer_Color(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, tLayer As String, Color_ID As Integer)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acLine As Line
            acLine = New Line(New Point3d(System.Convert.ToDouble(X1), System.Convert.ToDouble(Y1), 0), New Point3d(System.Convert.ToDouble(X2), System.Convert.ToDouble(Y2), 0))
            acLine.SetDatabaseDefaults()
            acLine.Layer = tLayer
            ' An explicit colour index replaces the colour the line would otherwise take from the
            ' database defaults.
            acLine.ColorIndex = Color_ID
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds an open polyline from pArray in list order, with straight segments (bulge 0) and zero
    ''' width. An empty list returns ObjectId.Null before any transaction is opened.
    ''' </summary>
    Public Function Add_PLine2c(pArray As ArrayList, tLayer As String, Optional cli As Integer = -1) As ObjectId
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        If pArray.Count = 0 Then Return ObjectId.Null
        Dim L As ObjectId = ObjectId.Null
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As New Polyline
            acPoly.SetDatabaseDefaults()
            For i As Integer = 0 To pArray.Count - 1
                ' Each item is converted from Object to Point2d, so the list must hold Point2d
                ' values and not the Point3d values that Get_Point2_Array2 returns.
                Dim P As Point2d = pArray.Item(i)
                acPoly.AddVertexAt(i, P, 0.0, 0.0, 0.0)
            Next
            acPoly.Layer = tLayer
            L = acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            ' Any positive cli gives colour 3, whatever its value; for example, cli = 5 still
            ' yields 3. The colour is set after appending, but it is still saved because Commit
            ' comes later.
            If cli > 0 Then
                acPoly.ColorIndex = 3
            End If
            acTrans.Commit()
        End Using
        Return L
    End Function
    ''' <summary>
    ''' Inserts a reference to the block definition named by block at point pArray, with default
    ''' scale and rotation, and returns its id.
    ''' </summary>
    Public Function Add_Block(pArray As Point3d, block As String, Optional cli As Integer = -1) As ObjectId
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim L As ObjectId = ObjectId.Null
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim TenBlock As ObjectId = Tbls.Search(acCurDb, block, Tbls.TBType.Block)
            ' When the lookup finds nothing, no reference is made and Commit is skipped, so
            ' disposing the transaction discards it and the function returns ObjectId.Null.
            If TenBlock <> ObjectId.Null Then
                Dim acBlockRef As BlockReference = New BlockReference(pArray, TenBlock)
                L = acBlkTblRec.AppendEntity(acBlockRef)
                acTrans.AddNewlyCreatedDBObject(acBlockRef, True)
                ' Same colour rule as Add_PLine2c: any positive cli gives colour index 3.
                If cli > 0 Then
                    acBlockRef.ColorIndex = 3
                End If
                acTrans.Commit()
            End If
        End Using
        Return L
    End Function
    ''' <summary>
    ''' Draws a horizontal break-line symbol at height Y: a straight run past both ends with a
    ''' zigzag centred on the midpoint. Min and Max make the order of tX1 and tX2 irrelevant. For
    ''' example, with caochu_MD() = 2.5, tX1 = 10, tX2 = 0 and Y = 5, the vertices are (-1,5),
    ''' (3.75,5), (3.75,6), (6.25,4), (6.25,5) and (11,5).
    ''' </summary>
    Public Sub Add_BreakLineX2(tX1, tX2, Y)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim tX1s = Math.Min(tX1, tX2)
            Dim tX2s = Math.Max(tX1, tX2)
            Dim acPoly As New Polyline
            Dim XX As Decimal = (tX1s + tX2s) / 2
            Dim bBT As Decimal = caochu_MD()
            ' One caochu_MD() / 2.5 sets both the overshoot past each end and the zigzag's height
            ' above and below Y. The full caochu_MD() is the zigzag's width.
            Dim acBCX As Decimal = caochu_MD() / 2.5
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(tX1s - acBCX, Y), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(1, New Point2d(XX - bBT / 2, Y), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(2, New Point2d(XX - bBT / 2, Y + acBCX), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(3, New Point2d(XX + bBT / 2, Y - acBCX), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(4, New Point2d(XX + bBT / 2, Y), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(5, New Point2d(tX2s + acBCX, Y), 0.0, 0.0, 0.0)
            acPoly.Layer = LA_BT()
            ' The fixed colour index 251 is set on the entity itself and overrides the colour of
            ' the LA_BT layer.
            acPoly.ColorIndex = 251
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Vertical form of Add_BreakLineX2 at abscissa X: the zigzag swings left at its lower corner
    ''' and right at its upper one. For example, with caochu_MD() = 2.5, X = 0, tY1 = 0 and tY2 =
    ''' 10, the vertices are (0,-1), (0,3.75), (-1,3.75), (1,6.25), (0,6.25) and (0,11).
    ''' </summary>
    Public Sub Add_BreakLineY2(X, tY1, tY2)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim tY1s = Math.Min(tY1, tY2)
            Dim tY2s = Math.Max(tY1, tY2)
            Dim acPoly As New Polyline
            Dim YY As Decimal = (tY1s + tY2s) / 2
            Dim acBCY As Decimal = caochu_MD() / 2.5
            Dim bBT As Decimal = caochu_MD()
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(X, tY1s - acBCY), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(1, New Point2d(X, YY - bBT / 2), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(2, New Point2d(X - acBCY, YY - bBT / 2), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(3, New Point2d(X + acBCY, YY + bBT / 2), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(4, New Point2d(X, YY + bBT / 2), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(5, New Point2d(X, tY2s + acBCY), 0.0, 0.0, 0.0)
            acPoly.Layer = LA_BT()
            acPoly.ColorIndex = 251
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Places single-line text at (X, Y) using the SYS_TS_TextStyleSM2 style, a height of
    ''' caochu_MD(), 70% glyph width and the LA_TEXT layer.
    ''' </summary>
    Public Sub Add_Text_L_SMText2(X As Decimal, Y As Decimal, tText As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        'Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTable As TextStyleTable
            ' The text style table is opened only for read, to turn the style name into an
            ' ObjectId.
            acTextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            '----- Add Text
            Dim acText As New DBText
            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(System.Convert.ToDouble(X), System.Convert.ToDouble(Y), 0)
            SET_TEXT_STYLE2(acText, acTextStyleTable(SYS_TS_TextStyleSM2))
            acText.Height = caochu_MD()
            acText.TextString = tText
            ' A width factor of 0.7 narrows each glyph to 70% of the style's normal width, without
            ' changing the height.
            acText.WidthFactor = 0.7
            acText.Layer = LA_TEXT()
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_Text_L_SMText2, except that the caller supplies the height and layer instead of
    ''' caochu_MD() and LA_TEXT.
    ''' </summary>
    Public Sub Add_Text_L_SMText2_32(X As Decimal, Y As Decimal, tText As String, tText_Height As Decimal, tText_Layer As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        'Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTable As TextStyleTable
            acTextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            '----- Add Text
            Dim acText As New DBText
            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(System.Convert.ToDouble(X), System.Convert.ToDouble(Y), 0)
            SET_TEXT_STYLE2(acText, acTextStyleTable(SYS_TS_TextStyleSM2))
            ' DBText.Height is a Double, so the Decimal argument is converted here.
            acText.Height = CDbl(tText_Height)
            acText.TextString = tText
            acText.WidthFactor = 0.7
            acText.Layer = tText_Layer
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub
End Module
