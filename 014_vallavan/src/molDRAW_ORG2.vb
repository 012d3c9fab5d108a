' Draws reinforced-concrete detail geometry (piles, columns, beams, rebar, stirrups, elevation
' marks, dimensions and labels) into model space of the active AutoCAD drawing. The low-level
' helpers each open their own transaction on the active document, append one entity or a small
' group, set a fixed or caller-given layer, and commit. The higher-level routines only combine
' those helpers, so each piece is committed on its own and a failure midway leaves the earlier
' pieces in the drawing. Sizes come from shared settings such as SYS_D_TextH_SM2, SYS_Rebar_Ao and
' kc_duongtron, and from the column and pilecap data tables. SYS_GET_OUT2 is the shared flag that
' the template loader and the point prompts use to tell callers to stop. The layers, text styles,
' dimension style and blocks named here must already exist in the drawing.
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.mdl_mong_don_s
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module molDRAW_ORG2
#Region "XU LY AUTOCAD NHIEU DOI TUONG : XU LY CONG DON THEO DANH SACH"

    ''' <summary>
    ''' Copies block definitions from Data\Template.dwg in the application folder into the active
    ''' drawing. On success SYS_GET_OUT2 ends False. When the file is missing, the method shows a
    ''' message, sets the flag True and returns without touching the drawing.
    ''' </summary>
    Public Sub Khoi_Tao_Moi_Truong_Do_Hoa2()
        Dim acDocMgr As DocumentCollection = Application.DocumentManager 'Get a reference to the document manager
        Dim acDoc As Document = acDocMgr.MdiActiveDocument 'Get a reference to the active document
        Dim acDocEd As Editor = acDoc.Editor 'Get a reference to the AutoCAD editor object
        Dim acCurDb As Database = acDoc.Database 'Get a reference to the current drawing object

        ' The side database is created with no default objects and no document, so it holds only
        ' what ReadDwgFile loads and never opens in the editor; the Using block disposes it even
        ' on the early exit below.
        Using TemplateDB As New Database(False, True) 'Doi tuong database tam
        ' The file name is added straight after the result of Return_App_Path2, so that result
        ' must already end with a path separator for the combined path to be valid.
        Dim tFileName As String = molFunc2.Return_App_Path2() + "Data\Template.dwg" 'Cai lan cai ten file DWG chua cac mau subdrawing
        '---Kiêm tra xem coi file Template.dwg co hay ko?
        If Not File.Exists(tFileName) Then 'Neu ko thi norlazo loi va thoat
            MsgBox("Không tìm thấy file 'Template.dwg'!" + tFileName, MsgBoxStyle.Critical, "Lỗi:")
            ' The flag is the only failure signal returned to the caller, because the Sub has no
            ' return value and raises no exception for a missing file.
            SYS_GET_OUT2 = True
            Exit Sub
        End If
        '------------------------------------------------------
        '---Doc file template vao Database tam
        TemplateDB.ReadDwgFile(tFileName, System.IO.FileShare.Read, True, "")
        '---Khai norlazo mang objectId =>Kiem tra objectId co trong file nay ko
        Dim blkObjIdCol As New ObjectIdCollection()

        '---Lay cac block table record can copy
        Dim acTransMgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = TemplateDB.TransactionManager
        ' This transaction only reads the template's block table and is never committed; disposing
        ' it ends it without changes, which is all a read-only pass needs.
        Using acTrans As Transaction = acTransMgr.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTransMgr.GetObject(TemplateDB.BlockTableId, OpenMode.ForRead, False)

            '---Duyet blocktable:
            For Each acObjId As ObjectId In acBlkTbl
                '---Mo ra:
                Dim acBlkTblRec As BlockTableRecord
                ' Each record in the template's block table is opened for read so its name can be
                ' tested against the three selection rules.
                acBlkTblRec = acTransMgr.GetObject(acObjId, OpenMode.ForRead, False)
                '---Kiem tra:
                '---1: Ten TieuDe/Block.Bim:
                If (acBlkTblRec.Name = "TIEUDE.BTKD") Then
                    '---Kiem tra neu la tieu de thi add them qua
                    blkObjIdCol.Add(acObjId)
                End If
                '---2:Ten Block.Cot: bat dau bang TH.
                If (Left(acBlkTblRec.Name, 3) = "TH.") Then
                    ' Any block whose name starts with the three characters "TH." is copied. The
                    ' exact-name tests before and after cannot match a "TH." name, so no id is
                    ' added twice.
                    blkObjIdCol.Add(acObjId)
                End If
                '---3:Ten: BLOCK.XDIT:
                If (acBlkTblRec.Name = "BLOCK.XDIT") Then
                    ' The three tests are independent Ifs, so a record whose name fits none of
                    ' them is simply not copied.
                    blkObjIdCol.Add(acObjId)
                End If
            Next
        End Using
        '---Tao doi tuong clone object:
        Dim idMap As New IdMapping()
        ' The chosen records are cloned into the current drawing's block table.
        ' DuplicateRecordCloning.Replace overwrites definitions of the same name that are already
        ' in the drawing, so the template version always wins. If no names matched, an empty
        ' collection is passed and nothing is copied.
        TemplateDB.WblockCloneObjects(blkObjIdCol, acCurDb.BlockTableId, idMap, DuplicateRecordCloning.Replace, False)
        ' TemplateDB is disposed by the Using block, after the clone has finished, also when
        ' anything above throws.


        SYS_GET_OUT2 = False
        End Using
    End Sub
    ''' <summary>
    ''' Assigns a text style to a text object through late binding: the first property name is
    ''' tried, and if setting it raises any exception the second property name is tried with the
    ''' same value. Both parameters are Object so the member is resolved at run time, and a missing
    ''' member surfaces as an exception that the Catch handles.
    ''' </summary>
    Sub SET_TEXT_STYLE2(ByVal acText As Object, ByVal TextTypeTable As Object)
        Try
            acText.TextStyle = TextTypeTable 'Cai nay la acdb
        Catch eX As Exception
            ' A failure in this second assignment is not caught here and reaches the caller,
            ' leaving its transaction uncommitted.
            acText.TextStyleID = TextTypeTable 'Cai nay la acmg
        End Try
    End Sub

#Region "NHAP DU LIEU: TU AUTOCAD (LAY TOA DO POINT)"
    ''' <summary>
    ''' Asks the user for one point and returns it. On Cancel it sets SYS_GET_OUT2 True and ends
    ''' without a Return, so VB hands back the default Point3d, the origin; callers must test the
    ''' flag, not the point.
    ''' </summary>
    Public Function Get_Point2(ByVal tText As Object) As Point3d
        '-------------------------------Lay thong tin (Get_Window_Point)---------------------------------'
        '---Description:    Prompts the user to select a point 
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acDocEd As Editor = acDoc.Editor
        Dim prPtRes As PromptPointResult
        Dim prPtOpts As New PromptPointOptions("")
        ' The line feed starts the prompt on a fresh command-line row.
        prPtOpts.Message = vbLf & tText
        prPtRes = acDocEd.GetPoint(prPtOpts)
        ' Value is read before the status is checked, but it is returned only on the non-cancel
        ' branch.
        Dim ResultWindowPt As Point3d = prPtRes.Value
        ' Only Cancel raises the flag; every other status, an error included, clears it and
        ' returns whatever Value holds.
        If (prPtRes.Status = PromptStatus.Cancel) Then
            SYS_GET_OUT2 = True
        Else
            SYS_GET_OUT2 = False
            Return ResultWindowPt
        End If
        '--------------------------------cac truong hop dac biet-------------------------------------------'
    End Function
    ''' <summary>
    ''' Collects points one after another until the user presses Enter, returning them as Point3d
    ''' items in pick order. Three picks then Enter return three points with the flag False; Esc
    ''' after two picks returns those two with the flag True.
    ''' </summary>
    Public Function Get_Point2_Array2(ByVal tText As String) As ArrayList
        '-------------------------------Lay thong tin (Get_Window_Point)---------------------------------'
        '---Description:    Prompt user for points enclosing an area
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acDocEd As Editor = acDoc.Editor
        Dim ppr As PromptPointResult     'The point we selected
        Dim ppo As PromptPointOptions 'The selection options
        ppo = New PromptPointOptions("")
        ppo.Message = vbLf & tText
        ' AllowNone makes a bare Enter end the prompt with status None, which is the loop's only
        ' normal exit; without it Enter would not stop the loop.
        ppo.AllowNone = True
        Dim pArray As ArrayList = New ArrayList()
        ppr = acDocEd.GetPoint(ppo)
        ' The first prompt is issued before the loop and each later one at the loop's end, so the
        ' status is always tested before its point is stored.
        Do While ppr.Status <> PromptStatus.None
            Dim tMPt As Point3d = ppr.Value
            ' On Cancel the points gathered so far are returned at once, with the flag set so the
            ' caller can tell a cancelled run from a finished one.
            If ppr.Status = PromptStatus.Cancel Then
                SYS_GET_OUT2 = True
                Return pArray
            End If
            ' Items are Point3d; Add_PLine2c unboxes Point2d, so this list must be converted
            ' before it is handed there.
            pArray.Add(tMPt)
            ppr = acDocEd.GetPoint(ppo)
        Loop
        SYS_GET_OUT2 = False
        Return pArray
    End Function
#End Region
#Region "XU LY AUTOCAD THEO TUNG DOI TUONG : BINH THUONG"
#Region "Add_Line2"
    ''' <summary>
    ''' Draws one line on the given layer in its own transaction. Coordinates are Decimal and widen
    ''' to Double in the Point3d constructor; Z is always 0.
    ''' </summary>
    Public Sub Add_Line2(ByVal X1 As Decimal, ByVal Y1 As Decimal, _
                        ByVal X2 As Decimal, ByVal Y2 As Decimal, _
                        ByVal tLayer As String)
        '-------------------------------Add Line2---------------------------------'
        '---Description:    AutoCAD Line drawing 
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            ' SetDatabaseDefaults runs before the layer is set; it applies the drawing's current
            ' layer, color and linetype, and the explicit layer below then replaces the default
            ' layer.
            acLine.SetDatabaseDefaults()
            ' The layer name must exist in the drawing.
            acLine.Layer = tLayer
            acBlkTblRec.AppendEntity(acLine)
            ' The new entity is registered with the transaction after it is appended; the
            ' transaction then owns it and the commit writes it.
            acTrans.AddNewlyCreatedDBObject(acLine, True)
            ' Without Commit, disposing the transaction at End Using aborts it and the line
            ' vanishes; the same holds for every helper here.
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_Line2, but also sets an AutoCAD color index that overrides the layer color for
    ''' this line only.
    ''' </summary>
    Public Sub Add_Line2_with_Layer_Color(ByVal X1 As Decimal, ByVal Y1 As Decimal, _
                        ByVal X2 As Decimal, ByVal Y2 As Decimal, _
                        ByVal tLayer As String, ByVal Color_ID As Integer)
        '-------------------------------Add Line2_with_Layer_Color---------------------------------'
        '---Description:    AutoCAD Line drawing 
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            acLine.SetDatabaseDefaults()
            acLine.Layer = tLayer
            acLine.ColorIndex = Color_ID
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_PLine2c"
    ''' <summary>
    ''' Builds one lightweight polyline through the given points in list order and adds it on the
    ''' given layer. The polyline is left open; callers that want a closed outline repeat the first
    ''' point at the end, as Add_Pile_Plan and Add_Column_Section do.
    ''' </summary>
    Public Sub Add_PLine2c(ByVal pArray As ArrayList, ByVal tLayer As String)
        '---Description: fills an array of Point2ds into a default polyline and then adds it to model space
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' An empty list returns before any database work, so no zero-vertex polyline is created. A
        ' single point still makes a one-vertex polyline.
        If (pArray.Count = 0) Then Exit Sub 'Neu array = 0 thi bo qua lenh
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            For nCnt As Int32 = 0 To pArray.Count - 1
                ' Each item is unboxed as Point2d, so a list holding Point3d or any other type
                ' throws InvalidCastException here and nothing is committed.
                Dim pt2d As Point2d = CType(pArray.Item(nCnt), Point2d)
                ' The vertex index equals the list index, so order is kept. Zero bulge and zero
                ' widths make every segment straight and thin.
                acPoly.AddVertexAt(nCnt, pt2d, 0, 0, 0)
            Next
            acPoly.Layer = tLayer
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using

    End Sub
#End Region
#Region "Add_BreakLineX2"
    ''' <summary>
    ''' Draws a horizontal break line at height Y across the span between tX1 and tX2. The line runs
    ''' a distance tA past each end and has a Z-shaped jog of width tW at the midpoint; both sizes
    ''' scale with SYS_D_TextH_SM2. With that height at 250, tX1 = 0, tX2 = 1000 and Y = 0, tA is
    ''' 100 and tW is 250, giving vertices (-100,0), (375,0), (375,100), (625,-100), (625,0) and
    ''' (1100,0).
    ''' </summary>
    Public Sub Add_BreakLineX2(ByVal tX1 As Object, ByVal tX2 As Object, ByVal Y As Object)
        '-------------------------------------------------------
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        '---TInh toan toa do
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Min and Max make the argument order irrelevant, so a span given right to left draws
            ' the same way.
            Dim tMinX As Object = Math.Min(tX1, tX2)
            Dim tMaxX As Object = Math.Max(tX1, tX2)
            '------------------------------------------------------------------
            Dim acPoly As Polyline = New Polyline()
            Dim tXC As Decimal = (tMinX + tMaxX) / 2
            Dim tW As Decimal = SYS_D_TextH_SM2 'Do dai soi text
            ' The jog height is the text height divided by 2.5; the jog rises tA above the line
            ' and falls tA below it.
            Dim tA As Decimal = SYS_D_TextH_SM2 / 2.5 'Do cao nhay nhot

            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(tMinX - tA, Y), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(tXC - tW / 2, Y), 0, 0, 0)
            ' Vertices two and three form the diagonal stroke of the jog, from tA above the line
            ' on the left to tA below it on the right.
            acPoly.AddVertexAt(2, New Point2d(tXC - tW / 2, Y + tA), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(tXC + tW / 2, Y - tA), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(tXC + tW / 2, Y), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(tMaxX + tA, Y), 0, 0, 0)
            '---Set Layer
            acPoly.Layer = "LA.BT"
            ' The fixed color index 251 overrides the color of layer LA.BT for this break line
            ' only.
            acPoly.ColorIndex = 251
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_BreakLineY2"
    ''' <summary>
    ''' Vertical counterpart of Add_BreakLineX2 at abscissa X, running from tY1 to tY2. It runs tW
    ''' past each end, where tW is SYS_D_TextH_SM2 / 2.5, and has a jog of height tH, equal to the
    ''' text height, centred on the midpoint. With height 250, X = 0 and a span from 0 to 1000, the
    ''' jog goes from (-100,375) to (100,625).
    ''' </summary>
    Public Sub Add_BreakLineY2(ByVal X As Object, ByVal tY1 As Object, ByVal tY2 As Object)
        '-------------------------------------------------------
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        '---TInh toan toa do
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Min and Max again remove any dependence on argument order.
            Dim tMinY As Object = Math.Min(tY1, tY2)
            Dim tMaxY As Object = Math.Max(tY1, tY2)
            '------------------------------------------------------------------
            Dim acPoly As Polyline = New Polyline()
            Dim tYC As Decimal = (tMinY + tMaxY) / 2
            Dim tW As Decimal = SYS_D_TextH_SM2 / 2.5 'Do dai soi text
            Dim tH As Decimal = SYS_D_TextH_SM2 'Do cao nhay nhot
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(X, tMinY - tW), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(X, tYC - tH / 2), 0, 0, 0)
            ' The jog's diagonal runs from tW left of the line at its lower end to tW right of it
            ' at its upper end.
            acPoly.AddVertexAt(2, New Point2d(X - tW, tYC - tH / 2), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(X + tW, tYC + tH / 2), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(X, tYC + tH / 2), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(X, tMaxY + tW), 0, 0, 0)
            '---Set Layer
            acPoly.Layer = "LA.BT"
            acPoly.ColorIndex = 251
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Text_L_SMText2"
    ''' <summary>
    ''' Adds left-aligned single-line text whose baseline start is at (X,Y), using style S.STEXT,
    ''' the shared small height, width factor 0.7 and layer LA.TEXT. Leader labels in the column
    ''' routines are placed with this method.
    ''' </summary>
    Public Sub Add_Text_L_SMText2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        '-------------------------------Add Text_SMText2 ve canh tren------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            ' Defaults are applied before position, style and height, so the explicit values set
            ' after this call take effect.
            acText.SetDatabaseDefaults()
            ' With the default left alignment, Position is the insertion point, so no alignment
            ' point is needed.
            acText.Position = New Point3d(X, Y, 0)
            ' The style is fetched by name from the text style table and must exist; its ObjectId
            ' is handed to SET_TEXT_STYLE2.
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.STEXT"))
            acText.Height = SYS_D_TextH_SM2
            acText.TextString = tText
            acText.WidthFactor = 0.7
            acText.Layer = "LA.TEXT"
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same left-aligned text as Add_Text_L_SMText2, but the caller supplies the height and the
    ''' layer instead of the shared small height and LA.TEXT.
    ''' </summary>
    Public Sub Add_Text_L_SMText2_32(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tText_Height As Decimal, ByVal tText_Layer As String)
        '-------------------------------Add Text_SMText2 ve canh tren------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.STEXT"))
            acText.Height = tText_Height
            acText.TextString = tText
            acText.WidthFactor = 0.7
            acText.Layer = tText_Layer
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Text_R_SMText2"
    ''' <summary>
    ''' Adds small text whose right end is anchored at (X,Y). Add_CosCD2 uses it so that the
    ''' elevation value ends flush with the end of its reference line.
    ''' </summary>
    Public Sub Add_Text_R_SMText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        '-------------------------------Add Text_SMText2 thang hang------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            ' Mode 2 is TextHorizontalMode.TextRight. For any mode other than left, AutoCAD places
            ' the text by AlignmentPoint, so that is set here instead of Position.
            acText.HorizontalMode = 2
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.STEXT"))
            acText.Height = SYS_D_TextH_SM2
            acText.TextString = tText
            acText.WidthFactor = 0.7
            acText.Layer = "LA.TEXT"
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Text_M_SMText2"
    ''' <summary>
    ''' Adds small text centred horizontally on X with its baseline at Y; Add_Rebar_X uses it for
    ''' the bar label over a bar.
    ''' </summary>
    Public Sub Add_Text_M_SMText2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        '-------------------------------Add Text_SMText2 thang hang------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            ' Mode 1 is TextHorizontalMode.TextCenter, so AlignmentPoint gives the horizontal
            ' centre of the baseline.
            acText.HorizontalMode = 1
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.STEXT"))
            acText.Height = SYS_D_TextH_SM2
            acText.TextString = tText
            acText.WidthFactor = 0.7
            acText.Layer = "LA.TEXT"
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Text_M_SMText2_90"
    ''' <summary>
    ''' Centred small text like Add_Text_M_SMText2, turned to read upward along a vertical bar;
    ''' Add_Rebar_Y uses it.
    ''' </summary>
    Public Sub Add_Text_M_SMText2_90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        '-------------------------------Add Text_SMText2 thang hang------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            acText.HorizontalMode = 1
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.STEXT"))
            acText.Height = SYS_D_TextH_SM2
            acText.TextString = tText
            acText.WidthFactor = 0.7
            acText.Layer = "LA.TEXT"
            ' Rotation is in radians, so PI / 2 turns the text 90 degrees counterclockwise. The
            ' centring from mode 1 then applies along the rotated baseline, which puts the middle
            ' of the text at (X,Y).
            acText.Rotation = Math.PI / 2
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Text_M_BIGText_with_Layer_WFactor"
    ''' <summary>
    ''' Adds a large centred title with style S.BTEXT, height SYS_D_TextH_BIG2 and width factor
    ''' 0.85. Add_Column_Section uses it for the underlined section heading below the section.
    ''' </summary>
    Public Sub Add_Text_M_BIGText_with_Layer_WFactor2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        '---Description:    Adds a text object to model space
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            acText.HorizontalMode = 1
            acText.AlignmentPoint = New Point3d(X, Y, 0)

            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.BTEXT"))
            acText.Height = SYS_D_TextH_BIG2
            acText.TextString = tText
            acText.WidthFactor = 0.85
            acText.Layer = tLayer
            ' Color index 60 is set after the layer, so the title keeps this color whatever the
            ' layer's color is.
            acText.ColorIndex = 60
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using

    End Sub
#End Region
#Region "Add_Text_M_MIDText2"
    ''' <summary>
    ''' Centred heading text with the S.BTEXT style and width factor 0.85, sized by SYS_D_TextH_MID2
    ''' and fixed to layer LA.TEXT with color index 60.
    ''' </summary>
    Public Sub Add_Text_M_MIDText2(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        '-------------------------------Add Text_SMText2 thang hang------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            acText.HorizontalMode = 1
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.BTEXT"))
            acText.Height = SYS_D_TextH_MID2
            acText.TextString = tText
            acText.WidthFactor = 0.85
            acText.Layer = "LA.TEXT"
            acText.ColorIndex = 60
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Betong_Lot"
    ''' <summary>
    ''' Draws a rectangle with corners (X1,Y1) and (X2,Y2) as four separate lines on LA.BT and fills
    ''' it with the predefined AR-CONC hatch on LA.KHAC. The boundary lines stay in the drawing.
    ''' </summary>
    Public Sub Add_Betong_Lot(ByVal X1 As Object, ByVal Y1 As Object, ByVal X2 As Object, ByVal Y2 As Object)
        '------------------------------------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '------Duoi
            Dim acLine1 As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y1, 0))
            acLine1.SetDatabaseDefaults()
            acLine1.Layer = "LA.BT"
            acBlkTblRec.AppendEntity(acLine1)
            acTrans.AddNewlyCreatedDBObject(acLine1, True)
            '------Phai
            Dim acLine2 As Line = New Line(New Point3d(X2, Y1, 0), New Point3d(X2, Y2, 0))
            acLine2.SetDatabaseDefaults()
            acLine2.Layer = "LA.BT"
            acBlkTblRec.AppendEntity(acLine2)
            acTrans.AddNewlyCreatedDBObject(acLine2, True)
            '------Tren
            Dim acLine3 As Line = New Line(New Point3d(X1, Y2, 0), New Point3d(X2, Y2, 0))
            acLine3.SetDatabaseDefaults()
            acLine3.Layer = "LA.BT"
            acBlkTblRec.AppendEntity(acLine3)
            acTrans.AddNewlyCreatedDBObject(acLine3, True)
            '------Trai
            Dim acLine4 As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X1, Y2, 0))
            acLine4.SetDatabaseDefaults()
            acLine4.Layer = "LA.BT"
            acBlkTblRec.AppendEntity(acLine4)
            acTrans.AddNewlyCreatedDBObject(acLine4, True)
            '------Hatch 
            '--Khai norlazo tap doi tuong can hatch
            Dim acObjIdColl As ObjectIdCollection = New ObjectIdCollection()
            ' The ObjectIds only exist because each line was appended and registered first; the
            ' loop below refers to the lines by these ids.
            acObjIdColl.Add(acLine1.ObjectId)
            acObjIdColl.Add(acLine2.ObjectId)
            acObjIdColl.Add(acLine3.ObjectId)
            acObjIdColl.Add(acLine4.ObjectId)
            '---
            Dim tScaleZ As Decimal = CDec(My.Computer.Registry.GetValue(REGEDIT_MD, "hatch_bt_MD", Nothing))
            '---Nhu vay bay gio moi chay:
            Dim oHatch As Hatch = New Hatch()
            ' The hatch is appended and registered before any pattern or loop is set. An
            ' associative hatch must already be in the database when its boundary ids are
            ' attached.
            acBlkTblRec.AppendEntity(oHatch)
            acTrans.AddNewlyCreatedDBObject(oHatch, True)
            oHatch.SetDatabaseDefaults()
            oHatch.SetHatchPattern(HatchPatternType.PreDefined, "AR-CONC")
            oHatch.PatternScale = tScaleZ
            ' The pattern is set a second time with its own type and name so that the scale
            ' assigned just before is applied to the pattern lines.
            oHatch.SetHatchPattern(oHatch.PatternType, oHatch.PatternName)
            oHatch.Associative = True
            ' The outer loop is made from the four line ids, and with Associative on the hatch
            ' stays linked to those lines.
            oHatch.AppendLoop(HatchLoopTypes.Outermost, acObjIdColl)
            ' EvaluateHatch computes the fill geometry now, within this transaction, before the
            ' commit.
            oHatch.EvaluateHatch(True)
            '----------------------------------
            oHatch.Layer = "LA.KHAC"
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Circle2c"
    ''' <summary>
    ''' Adds one circle of radius R centred at (X,Y) on the given layer; Add_Pile_Plan uses it for
    ''' round piles and Add_Column_Section for bar markers.
    ''' </summary>
    Public Sub Add_Circle2c(ByVal X As Decimal, ByVal Y As Decimal, _
                       ByVal R As Decimal, ByVal tLayer As String)

        '-----------------------------------------------------
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acCircle As Circle = New Circle()
            acCircle.SetDatabaseDefaults()
            acCircle.Center = New Point3d(X, Y, 0)
            acCircle.Radius = R
            acCircle.Layer = tLayer
            acBlkTblRec.AppendEntity(acCircle)
            acTrans.AddNewlyCreatedDBObject(acCircle, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same as Add_Circle2c but also sets a color index that overrides the layer color;
    ''' Add_SNode2_2 uses it for its alternative bar marker.
    ''' </summary>
    Public Sub Add_Circle2c_with_Color(ByVal X As Decimal, ByVal Y As Decimal, _
                   ByVal R As Decimal, ByVal tLayer As String, ByVal Color_ID As Integer)

        '-----------------------------------------------------
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acCircle As Circle = New Circle()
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
#End Region
#Region "Add_DimY"
    ''' <summary>
    ''' Adds a horizontal dimension measuring from X1 to X2 at height Y, with style S.DIM25 on layer
    ''' LA.DIM. DY moves the dimension line up when positive and down when negative.
    ''' </summary>
    Public Sub Add_DimX2(ByVal X1 As Object, ByVal X2 As Object, ByVal Y As Object, ByVal DY As Object)
        '-------------------------Add thang DimX:voi cac tham so chu yeu laf X va Y---------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Equal ends give a zero-length dimension, so the call returns before any transaction
        ' starts. The Object arguments are compared through late binding.
        If X1 = X2 Then Exit Sub
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            'Open the Dim style table for read
            Dim acDimStyleTbl As DimStyleTable
            acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
            '---------------------------------------------------------------'
            Dim acDim As RotatedDimension = New RotatedDimension
            acDim.SetDatabaseDefaults()
            acDim.XLine1Point = New Point3d(X1, Y, 0)
            acDim.XLine2Point = New Point3d(X2, Y, 0)
            acDim.Rotation = 0
            ' For a rotation of 0 only the Y of DimLinePoint matters. Add_Column_Section passes Y
            ' = Yo - cy - 100 with a negative DY, which puts the dimension line SYS_D_DimFoot12
            ' below that level.
            acDim.DimLinePoint = New Point3d(X2, Y + DY, 0)
            ' The dimension style is looked up by name and must exist in the drawing.
            acDim.DimensionStyle = acDimStyleTbl.Item("S.DIM25")
            acDim.Layer = "LA.DIM"
            '---Add demension---'
            acBlkTblRec.AppendEntity(acDim)
            acTrans.AddNewlyCreatedDBObject(acDim, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Vertical counterpart of Add_DimX2: it measures Y1 to Y2 at abscissa X, and DX moves the
    ''' dimension line right when positive and left when negative.
    ''' </summary>
    Public Sub Add_DimY2(ByVal X As Object, ByVal Y1 As Object, ByVal Y2 As Object, ByVal DX As Object)
        '-------------------------Add thang DimY---------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        If Y1 = Y2 Then Exit Sub
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            'Open the Dim style table for read
            Dim acDimStyleTbl As DimStyleTable
            acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
            '---------------------------------------------------------------'
            Dim acDim As RotatedDimension = New RotatedDimension()
            acDim.SetDatabaseDefaults()
            acDim.XLine1Point = New Point3d(X, Y1, 0)
            acDim.XLine2Point = New Point3d(X, Y2, 0)
            ' A rotation of PI / 2 measures along Y; the dimension line then runs through X + DX,
            ' and the Y1 in that point only anchors it.
            acDim.Rotation = PI / 2
            acDim.DimLinePoint = New Point3d(X + DX, Y1, 0)
            acDim.DimensionStyle = acDimStyleTbl.Item("S.DIM25")
            acDim.Layer = "LA.DIM"
            '---Add demension---'
            acBlkTblRec.AppendEntity(acDim)
            acTrans.AddNewlyCreatedDBObject(acDim, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_HATCH_COT"
    ''' <summary>
    ''' Fills the rectangle with corners (X1,Y1) and (X2,Y2) with a user-defined hatch at scale 40
    ''' on LA.KHAC. It draws four temporary boundary lines with color index 5 and erases them once
    ''' the fill has been computed, so only the hatch remains.
    ''' </summary>
    Public Sub Add_HATCH_COT(ByVal X1 As Decimal, ByVal Y1 As Decimal, _
                               ByVal X2 As Decimal, ByVal Y2 As Decimal)

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            'Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '---Duoi
            Dim acLine1 As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y1, 0))
            acLine1.SetDatabaseDefaults()
            acLine1.Layer = "LA.BT"
            acLine1.ColorIndex = 5 'mau xanh ly
            acBlkTblRec.AppendEntity(acLine1)
            acTrans.AddNewlyCreatedDBObject(acLine1, True)
            '---Phai
            Dim acLine2 As Line = New Line(New Point3d(X2, Y1, 0), New Point3d(X2, Y2, 0))
            acLine2.SetDatabaseDefaults()
            acLine2.Layer = "LA.BT"
            acLine2.ColorIndex = 5 'mau xanh ly
            acBlkTblRec.AppendEntity(acLine2)
            acTrans.AddNewlyCreatedDBObject(acLine2, True)
            '---Khai norlazo duong line #3
            Dim acLine3 As Line = New Line(New Point3d(X1, Y2, 0), New Point3d(X2, Y2, 0))
            acLine3.SetDatabaseDefaults()
            acLine3.Layer = "LA.BT"
            acLine3.ColorIndex = 5 'mau xanh ly
            acBlkTblRec.AppendEntity(acLine3)
            acTrans.AddNewlyCreatedDBObject(acLine3, True)
            '---Trai
            Dim acLine4 As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X1, Y2, 0))
            acLine4.SetDatabaseDefaults()
            acLine4.Layer = "LA.BT"
            acLine4.ColorIndex = 5 'mau xanh ly
            acBlkTblRec.AppendEntity(acLine4)
            acTrans.AddNewlyCreatedDBObject(acLine4, True)
            '---Hatch---
            '--Khai norlazo tap doi tuong can hatch
            Dim acObjIdColl As ObjectIdCollection = New ObjectIdCollection()
            acObjIdColl.Add(acLine1.ObjectId)
            acObjIdColl.Add(acLine2.ObjectId)
            acObjIdColl.Add(acLine3.ObjectId)
            acObjIdColl.Add(acLine4.ObjectId)
            '---Nhu vay bay gio moi chay:
            Dim oHatch As Hatch = New Hatch()
            ' As in Add_Betong_Lot, the hatch is placed in the database before its pattern and its
            ' associative loop are set.
            acBlkTblRec.AppendEntity(oHatch)
            acTrans.AddNewlyCreatedDBObject(oHatch, True)
            oHatch.SetDatabaseDefaults()
            oHatch.SetHatchPattern(HatchPatternType.UserDefined, "hatch")
            oHatch.PatternScale = 40 'scale of pattern
            ' Re-applying the pattern makes the scale of 40 set just before take effect.
            oHatch.SetHatchPattern(oHatch.PatternType, oHatch.PatternName)
            oHatch.Associative = True
            oHatch.AppendLoop(HatchLoopTypes.Outermost, acObjIdColl)
            oHatch.EvaluateHatch(True)
            '----------------------------------
            oHatch.Layer = "LA.KHAC"
            ' The boundary lines are erased only after EvaluateHatch has produced the fill, and
            ' still inside the same transaction, so the commit writes the hatch without them.
            acLine1.Erase(True) '---Xoa duong line duoi
            acLine2.Erase(True) '---Xoa duong line phai
            acLine3.Erase(True) '---Xoa duong line tren
            acLine4.Erase(True) '---Xoa duong line trai
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "View_AutoCAD"
    ''' <summary>
    ''' Prompts the user to select objects, and the selection accepts only entities of type GHOST.
    ''' </summary>
    Public Sub View_AutoCAD()
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        Dim filList(0) As TypedValue
        ' DxfCode.Start is group code 0, the entity type name, so the filter restricts what the
        ' selection can pick.
        filList.SetValue(New TypedValue(DxfCode.Start, "GHOST"), 0)
        Dim filter As SelectionFilter = New SelectionFilter(filList)
        Dim acSsPrompt As PromptSelectionResult = ed.GetSelection(filter)
    End Sub
#End Region

#Region "ADD_U_BAR_X"
#Region "Add_U_Bar_X"
    ''' <summary>
    ''' Draws a U-shaped bar on layer LA.TC. It starts at (X1,Y1), runs vertically to Y2, crosses to
    ''' X2 and rises or falls to Y3, with 30-unit rounded corners at the bottom. With X1 = 0, X2 =
    ''' 1000, Y1 = 500, Y2 = 0 and Y3 = 500, DY is 1 and the vertices are (0,500), (0,30), (30,0),
    ''' (970,0), (1000,30) and (1000,500).
    ''' </summary>
    Public Sub Add_U_Bar_X(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal Y3 As Decimal)
        '-------------------------------Add Line---------------------------------'
        '---Description:    AutoCAD Line drawing 
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            ' DY is the sign of Y1 - Y2: +1 when the legs hang down to Y2 and -1 when they rise to
            ' it. Y1 must differ from Y2, because dividing a Decimal by zero throws.
            Dim DY As Decimal = (Y1 - Y2) / Abs(Y1 - Y2)
            acPoly.AddVertexAt(0, New Point2d(X1, Y1), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(X1, Y2 + 30 * DY), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(X1 + 30, Y2), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(X2 - 30, Y2), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(X2, Y2 + 30 * DY), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(X2, Y3), 0, 0, 0)

            '---Lam goc tron lai 
            acPoly.SetBulgeAt(1, 0.41421356237309515 * DY)
            acPoly.SetBulgeAt(3, 0.41421356237309515 * DY)

            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#End Region

#Region "BO_DAI_CAC_DAI_DO"
#Region "Add_Stirrup_Rec"
    ''' <summary>
    ''' Draws a closed rectangular stirrup inside corners (X1,Y1) lower left and (X2,Y2) upper
    ''' right, with every corner rounded at radius 30, on layer LA.TC. Add_Column_Section calls it
    ''' 30 inside the column outline.
    ''' </summary>
    Public Sub Add_Stirrup_Rec(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal)
        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            ' The nine vertices go around counterclockwise from the left side: bottom, right, top,
            ' then back to the start. The last vertex repeats the first, so the outline closes
            ' without setting Closed.
            acPoly.AddVertexAt(0, New Point2d(X1, Y1 + 30), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(X1 + 30, Y1), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(X2 - 30, Y1), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(X2, Y1 + 30), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(X2, Y2 - 30), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(X2 - 30, Y2), 0, 0, 0)
            acPoly.AddVertexAt(6, New Point2d(X1 + 30, Y2), 0, 0, 0)
            acPoly.AddVertexAt(7, New Point2d(X1, Y2 - 30), 0, 0, 0)
            acPoly.AddVertexAt(8, New Point2d(X1, Y1 + 30), 0, 0, 0)
            '------------------------------------------------------
            acPoly.SetBulgeAt(0, 0.41421356237309515)
            acPoly.SetBulgeAt(2, 0.41421356237309515)
            acPoly.SetBulgeAt(4, 0.41421356237309515)
            acPoly.SetBulgeAt(6, 0.41421356237309515)
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Stirrup_C"
    ''' <summary>
    ''' Draws a C-shaped tie on layer LA.TC between X1 and X2 around height Y. Each end has a
    ''' semicircular hook of radius 22 and a straight 30-unit tail back inward along Y - 22.
    ''' </summary>
    Public Sub Add_Stirrup_C(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal)
        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(X1 + 52, Y - 22), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(X1 + 22, Y - 22), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(X1 + 22, Y + 22), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(X2 - 22, Y + 22), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(X2 - 22, Y - 22), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(X2 - 52, Y - 22), 0, 0, 0)
            '------------------------------------------------------
            acPoly.SetBulgeAt(1, -1)
            acPoly.SetBulgeAt(3, -1)
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#End Region

#Region "Add_SNode"
    ''' <summary>
    ''' Inserts a reference to block BLOCK.TC at (X,Y) on layer LA.TC, at the default scale and
    ''' rotation, as the marker for a bar seen in section.
    ''' </summary>
    Public Sub Add_SNode2(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '----------------------------------------------'
            Dim acObjId As ObjectId = acBlkTbl.Item("BLOCK.TC")
            '---Bat 1 doi tuong:
            Dim acBlkRef As BlockReference = New BlockReference(New Point3d(X, Y, 0), acObjId)
            acBlkRef.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Alternative bar marker: a circle of radius 12 with color index 3 on LA.TC, drawn by the
    ''' colored-circle helper instead of the block.
    ''' </summary>
    Public Sub Add_SNode2_2(ByVal X As Decimal, ByVal Y As Decimal)
        Add_Circle2c_with_Color(X, Y, 12, "LA.TC", 3)
    End Sub
#End Region

#Region "ADD THEP"
    ''' <summary>
    ''' Draws a bar mark: a circle sized by the small text height and the mark number centred in it.
    ''' The two parts are committed in separate transactions. The Object arguments are converted at
    ''' run time to the Decimal and String parameters of the helpers.
    ''' </summary>
    Public Sub Add_SoThep2(ByVal X As Object, ByVal Y As Object, ByVal SoThep As Object)
        '---------------------------------------------------------'
        Add_Circle2c_ST(X, Y)
        Add_Text_ST(X, Y, SoThep)
    End Sub
    ''' <summary>
    ''' Same bar mark with the number turned 90 degrees, for labels placed beside vertical bars.
    ''' </summary>
    Public Sub Add_SoThep2_90(ByVal X As Object, ByVal Y As Object, ByVal SoThep As Object)
        '---------------------------------------------------------'
        Add_Circle2c_ST(X, Y)
        Add_Text_ST_90(X, Y, SoThep)
    End Sub
#Region "Add_Circle2c_ST"
    ''' <summary>
    ''' Circle for a bar mark at (X,Y) on LA.KHAC with color index 251. Its radius is
    ''' SYS_D_TextH_SM2, the same height Add_Text_ST uses for the number inside, so the circle
    ''' scales with the text.
    ''' </summary>
    Public Sub Add_Circle2c_ST(ByVal X As Decimal, ByVal Y As Decimal)
        '-----------------------------------------------------
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acCircle As Circle = New Circle()
            acCircle.SetDatabaseDefaults()
            acCircle.Center = New Point3d(X, Y, 0)
            acCircle.Radius = SYS_D_TextH_SM2
            acCircle.Layer = "LA.KHAC"
            acCircle.ColorIndex = 251
            acBlkTblRec.AppendEntity(acCircle)
            acTrans.AddNewlyCreatedDBObject(acCircle, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Text_ST"
    ''' <summary>
    ''' Writes the bar-mark number centred both ways on (X,Y), so it sits in the middle of the
    ''' circle drawn by Add_Circle2c_ST.
    ''' </summary>
    Public Sub Add_Text_ST(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        '-------------------------------Add Text_SMText2 thang hang------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            acText.HorizontalMode = 1
            ' Mode 2 is TextVerticalMode.TextVerticalMid. With horizontal mode 1 it puts the
            ' middle of the text on the alignment point rather than the baseline.
            acText.VerticalMode = 2
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.STEXT"))
            acText.Height = SYS_D_TextH_SM2
            acText.TextString = tText
            acText.Layer = "LA.TEXT"
            acText.WidthFactor = 0.7
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Text_ST_90"
    ''' <summary>
    ''' Same centred bar-mark number as Add_Text_ST, rotated by PI / 2 to read upward.
    ''' </summary>
    Public Sub Add_Text_ST_90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        '-------------------------------Add Text_SMText2 thang hang------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
            Dim acText As DBText = New DBText()
            acText.SetDatabaseDefaults()
            acText.HorizontalMode = 1
            acText.VerticalMode = 2
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE2(acText, acTextStyleTbl.Item("S.STEXT"))
            acText.Height = SYS_D_TextH_SM2
            acText.TextString = tText
            acText.Layer = "LA.TEXT"
            acText.WidthFactor = 0.7
            acText.Rotation = Math.PI / 2
            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region


#Region "Add_Stick2"
    ''' <summary>
    ''' Draws a short 45-degree tick centred on (X,Y) to mark where a leader meets a bar, on LA.KHAC
    ''' with color index 3. Each end lies 0.32 text heights from the centre on both axes; with a
    ''' height of 250 it runs from (X-80, Y-80) to (X+80, Y+80).
    ''' </summary>
    Public Sub Add_Stick2(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acLine As Line = New Line(New Point3d(X - 0.32 * SYS_D_TextH_SM2, Y - 0.32 * SYS_D_TextH_SM2, 0), _
                                          New Point3d(X + 0.32 * SYS_D_TextH_SM2, Y + 0.32 * SYS_D_TextH_SM2, 0))
            acLine.SetDatabaseDefaults()
            acLine.Layer = "LA.KHAC"
            acLine.ColorIndex = 3
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#End Region

#End Region
#Region "Add_CosCD"
    Public Sub Add_CosCD2(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL As Decimal)

        Add_CosCD2_Symbol(X, Y)
        Add_Line2(X + 87.5, Y, X + 87.5, Y + 250, "LA.KHAC")
        Add_Line2(X + 87.5 - 75, Y + 115, X + 87.5 - 75 + 350, Y + 115, "LA.KHAC")
        '--------------------------------------------------------------------'
        Dim tText As String = Str(Math.Round(EL, 3)).Trim
        If EL >= 0 Then
            ' Values of 1 and above get a "+" prefix; a value such as 1.5 becomes "+1.5" before
            ' padding.
            If EL >= 1 Then
                tText = "+" + tText
            Else
                ' When the text begins with a bare decimal point, as in ".25", it becomes "+0.25".
                ' A plain 0 has no point and gets no sign here.
                If Left(tText, 1) = "." Then
                    tText = "+0" + tText
                End If
            End If
            ' The padding is tested from the right. A point second from the end adds "00", a point
            ' third from the end adds "0", and if the fourth character from the end is still not a
            ' point ".000" is added. This gives "+1.5" to "+1.500", "+0.25" to "+0.250" and "+2"
            ' to "+2.000".
            If Left(Right(tText, 2), 1) = "." Then
                tText = tText + "00"
            End If
            If Left(Right(tText, 3), 1) = "." Then
                tText = tText + "0"
            End If
            If Left(Right(tText, 4), 1) <> "." Then
                tText = tText + ".000"
            End If
        Else
            ' For values between -1 and 0, text starting "-." has "0" put after the minus, so
            ' "-.5" becomes "-0.5" and is then padded to "-0.500".
            If EL > -1 Then
                If Left(tText, 2) = "-." Then
                    tText = "-0" + Right(tText, Len(tText) - 1)
                End If
            End If
            ' The same right-hand padding as on the positive branch, so "-1.25" becomes "-1.250".
            If Left(Right(tText, 2), 1) = "." Then
                tText = tText + "00"
            End If
            If Left(Right(tText, 3), 1) = "." Then
                tText = tText + "0"
            End If
            If Left(Right(tText, 4), 1) <> "." Then
                tText = tText + ".000"
            End If

        End If
        ' Zero ends as "0.000" with no sign from the branches above and gets the AutoCAD control
        ' code %%p, which displays as a plus-minus sign.
        If EL = 0 Then tText = "%%p" + tText
        ' Right-aligned text whose right end is at the right end of the horizontal line, 20 units
        ' above it.
        Add_Text_R_SMText(X + 87.5 - 75 + 350, Y + 115 + 20, tText)
    End Sub
    ''' <summary>
    ''' Inserts block BLOCK.COS at (X,Y) on LA.KHAC as the symbol part of the elevation mark; the
    ''' block must already be defined in the drawing.
    ''' </summary>
    Public Sub Add_CosCD2_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        '-----------------------------------------------------
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '----------------------------------------------'
            Dim acObjId As ObjectId = acBlkTbl.Item("BLOCK.COS")
            '---Bat 1 doi tuong:
            Dim acBlkRef As BlockReference = New BlockReference(New Point3d(X, Y, 0), acObjId)
            acBlkRef.Layer = "LA.KHAC"
            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#End Region
#Region "XU LY CAC LENH VE CAC CAU KIEN BTCT THAY DOI LIEN TUC THEO MOT/MOT VAI TON"

    ''' <summary>
    ''' Draws a pile in plan at centre (X,Y): shape 1 is a square of side Size and shape 2 a circle
    ''' of diameter Size, both on LA.DUT. Two axis lines on LA.TRUC cross the centre and reach 50
    ''' past the outline on each side. Any other shape value draws only the axes.
    ''' </summary>
    Public Sub Add_Pile_Plan(ByVal X As Decimal, ByVal Y As Decimal, _
                             ByVal Size As Integer, ByVal Pile_Shape As Integer)

        Select Case Pile_Shape
            Case 1
                Dim tArray As New ArrayList
                ' The square's first corner is repeated as the fifth point, because Add_PLine2c
                ' leaves polylines open.
                tArray.Add(New Point2d(X - Size / 2, Y - Size / 2))
                tArray.Add(New Point2d(X - Size / 2, Y + Size / 2))
                tArray.Add(New Point2d(X + Size / 2, Y + Size / 2))
                tArray.Add(New Point2d(X + Size / 2, Y - Size / 2))
                tArray.Add(New Point2d(X - Size / 2, Y - Size / 2))
                Add_PLine2c(tArray, "LA.DUT")
            Case 2
                ' Size is an Integer, but / divides as floating point, so an odd Size gives a
                ' radius ending in .5.
                Add_Circle2c(X, Y, Size / 2, "LA.DUT")
        End Select
        ' Each axis is Size + 100 long; with Size = 300 the horizontal axis runs from X - 200 to X
        ' + 200.
        Add_Line2(X - Size / 2 - 50, Y, X + Size / 2 + 50, Y, "LA.TRUC")
        Add_Line2(X, Y - Size / 2 - 50, X, Y + Size / 2 + 50, "LA.TRUC")
    End Sub
    ''' <summary>
    ''' Draws the top of a pile in section, centred on X with its head at Y + 100, using fixed
    ''' offsets. With Size = 300 at (0,0) the open outline runs (-150,-100), (-150,100), (150,100),
    ''' (150,-100). Two slanted LA.TD lines go from (-125,100) to (-225,500) and from (125,100) to
    ''' (225,500). Short LA.BT lines drop the sides to -200, a centreline runs from 150 down to
    ''' -250, and a break line crosses at -200.
    ''' </summary>
    Public Sub Add_Pile_Section(ByVal X As Decimal, ByVal Y As Decimal, _
                               ByVal Size As Integer)


        Dim tX1 As Decimal = X - Size / 2
        Dim tX2 As Decimal = X + Size / 2
        Dim tArray As New ArrayList
        tArray.Add(New Point2d(tX1, Y - 100))
        tArray.Add(New Point2d(tX1, Y + 100))
        tArray.Add(New Point2d(tX2, Y + 100))
        tArray.Add(New Point2d(tX2, Y - 100))
        ' Only four points are passed, so the outline is open at the bottom, where the break line
        ' below cuts the pile.
        Add_PLine2c(tArray, "LA.DUT")
        Add_Line2(X - Size / 2 + 25, Y + 100, X - Size / 2 + 25 - 100, Y + 500, "LA.TD")
        Add_Line2(X + Size / 2 - 25, Y + 100, X + Size / 2 - 25 + 100, Y + 500, "LA.TD")
        Add_Line2(X - Size / 2, Y - 100, X - Size / 2, Y - 200, "LA.BT")
        Add_Line2(X + Size / 2, Y - 100, X + Size / 2, Y - 200, "LA.BT")
        Add_Line2(X, Y + 150, X, Y - 250, "LA.TRUC")
        Add_BreakLineX2(X - Size / 2, X + Size / 2, Y - 200)
    End Sub

#Region "ADD_THEP"
#Region "Add_Rebar_X"
    ''' <summary>
    ''' Draws a horizontal slab bar between X1 and X2 at height Y, with a label and a bar mark. The
    ''' bar is inset by SYS_Rebar_Ao at each end, and its hooks, SYS_Rebar_Doan_Be_Moc_Draw long,
    ''' point up for the bottom layer on LA.TC and down for the top layer on LA.TD.
    ''' </summary>
    Public Sub Add_Rebar_X(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer, ByVal is_Bottom_Layer As Boolean)
        '---
        If is_Bottom_Layer = True Then
            Dim acPArray As New ArrayList
            acPArray.Add(New Point2d(X1 + SYS_Rebar_Ao, Y + SYS_Rebar_Doan_Be_Moc_Draw))
            acPArray.Add(New Point2d(X1 + SYS_Rebar_Ao, Y))
            acPArray.Add(New Point2d(X2 - SYS_Rebar_Ao, Y))
            acPArray.Add(New Point2d(X2 - SYS_Rebar_Ao, Y + SYS_Rebar_Doan_Be_Moc_Draw))
            Add_PLine2c(acPArray, "LA.TC")
        Else
            Dim acPArray As New ArrayList
            acPArray.Add(New Point2d(X1 + SYS_Rebar_Ao, Y - SYS_Rebar_Doan_Be_Moc_Draw))
            acPArray.Add(New Point2d(X1 + SYS_Rebar_Ao, Y))
            acPArray.Add(New Point2d(X2 - SYS_Rebar_Ao, Y))
            acPArray.Add(New Point2d(X2 - SYS_Rebar_Ao, Y - SYS_Rebar_Doan_Be_Moc_Draw))
            Add_PLine2c(acPArray, "LA.TD")
        End If
        ' The label is the %%c diameter control code, then the diameter Fi, the spacing symbol and
        ' the spacing A.
        Dim tText As String = "%%c" + CStr(Fi) + SYS_Rebar_ASymbol + CStr(A)
        ' X1 / 4 + 3 X2 / 4 is the point three quarters of the way from X1 to X2; with X1 = 0 and
        ' X2 = 4000 the label is centred at 3000, SYS_TextFoot above the bar.
        Add_Text_M_SMText2((X1 / 4) + (X2 * 3 / 4), Y + SYS_TextFoot, tText)
        ' The bar mark circle goes at the same X, kc_duongtron below the bar, so the label and the
        ' mark stand on opposite sides of it.
        Add_SoThep2((X1 / 4) + (X2 * 3 / 4), Y - kc_duongtron, So_Hieu)
    End Sub
#End Region
#Region "Add_Rebar_Y"
    ''' <summary>
    ''' Vertical counterpart of Add_Rebar_X at abscissa X between Y1 and Y2. Bottom-layer hooks
    ''' point toward -X on LA.TC and top-layer hooks toward +X on LA.TD.
    ''' </summary>
    Public Sub Add_Rebar_Y(ByVal X As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer, ByVal is_Bottom_Layer As Boolean)
        '---
        If is_Bottom_Layer = True Then
            Dim acPArray As New ArrayList
            acPArray.Add(New Point2d(X - SYS_Rebar_Doan_Be_Moc_Draw, Y1 + SYS_Rebar_Ao))
            acPArray.Add(New Point2d(X, Y1 + SYS_Rebar_Ao))
            acPArray.Add(New Point2d(X, Y2 - SYS_Rebar_Ao))
            acPArray.Add(New Point2d(X - SYS_Rebar_Doan_Be_Moc_Draw, Y2 - SYS_Rebar_Ao))
            Add_PLine2c(acPArray, "LA.TC")
        Else
            Dim acPArray As New ArrayList
            acPArray.Add(New Point2d(X + SYS_Rebar_Doan_Be_Moc_Draw, Y1 + SYS_Rebar_Ao))
            acPArray.Add(New Point2d(X, Y1 + SYS_Rebar_Ao))
            acPArray.Add(New Point2d(X, Y2 - SYS_Rebar_Ao))
            acPArray.Add(New Point2d(X + SYS_Rebar_Doan_Be_Moc_Draw, Y2 - SYS_Rebar_Ao))
            Add_PLine2c(acPArray, "LA.TD")
        End If
        Dim tText As String = "%%c" + CStr(Fi) + SYS_Rebar_ASymbol + CStr(A)
        ' The rotated label sits SYS_TextFoot left of the bar and the rotated mark kc_duongtron
        ' right of it, both at the three-quarter point from Y1 to Y2.
        Add_Text_M_SMText2_90(X - SYS_TextFoot, (Y1 / 4) + (Y2 * 3 / 4), tText)
        Add_SoThep2_90(X + kc_duongtron, (Y1 / 4) + (Y2 * 3 / 4), So_Hieu)

    End Sub
#End Region
#End Region

#Region "ADD_TYPICAL_BAR"
#Region "Add_U_Bar_with_Round"
    ''' <summary>
    ''' Draws a U bar of width Dx and depth Dy from the corner (Xo,Yo), with corners rounded at
    ''' radius SYS_Rebar_Ao, on LA.TC. When is_Up is True the U opens upward with its base at Yo -
    ''' Dy; otherwise it opens downward with its base at Yo.
    ''' </summary>
    Public Sub Add_U_Bar_with_Round(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal Dx As Decimal, ByVal Dy As Decimal, ByVal is_Up As Boolean)
        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            If is_Up = True Then
                acPoly.AddVertexAt(0, New Point2d(Xo, Yo), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Yo - Dy + SYS_Rebar_Ao), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo + SYS_Rebar_Ao, Yo - Dy), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo + Dx - SYS_Rebar_Ao, Yo - Dy), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(Xo + Dx, Yo - Dy + SYS_Rebar_Ao), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(Xo + Dx, Yo), 0, 0, 0)
                '---Lam goc tron lai 
                acPoly.SetBulgeAt(1, 0.41421356237309515)
                acPoly.SetBulgeAt(3, 0.41421356237309515)
            Else
                acPoly.AddVertexAt(0, New Point2d(Xo, Yo - Dy), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Yo - SYS_Rebar_Ao), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo + SYS_Rebar_Ao, Yo), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo + Dx - SYS_Rebar_Ao, Yo), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(Xo + Dx, Yo - SYS_Rebar_Ao), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(Xo + Dx, Yo - Dy), 0, 0, 0)
                '---Lam goc tron lai 
                acPoly.SetBulgeAt(1, -0.41421356237309515)
                acPoly.SetBulgeAt(3, -0.41421356237309515)
            End If
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_U_Bar"
    ''' <summary>
    ''' Same U bar as Add_U_Bar_with_Round but with square corners, so no bulges are set and the
    ''' four vertices sit exactly at the corners.
    ''' </summary>
    Public Sub Add_U_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal Dx As Decimal, ByVal Dy As Decimal, ByVal is_Up As Boolean)
        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            If is_Up = True Then
                acPoly.AddVertexAt(0, New Point2d(Xo, Yo), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Yo - Dy), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo + Dx, Yo - Dy), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo + Dx, Yo), 0, 0, 0)

            Else
                acPoly.AddVertexAt(0, New Point2d(Xo, Yo - Dy), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Yo), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo + Dx, Yo), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo + Dx, Yo - Dy), 0, 0, 0)

            End If
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Draw Typical Bar"
    ''' <summary>
    ''' Draws a bracket-shaped typical bar: a vertical back at Xo - tW / 2 from Y1 to Y2, with a leg
    ''' of length tW returning to Xo + tW / 2 at each end. tW is the hook length
    ''' SYS_Rebar_Doan_Be_Moc_Draw, so the bracket is centred on Xo.
    ''' </summary>
    Public Sub Add_Typical_Bar(ByVal Xo As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal)
        Dim tW As Decimal = SYS_Rebar_Doan_Be_Moc_Draw
        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(Xo + tW / 2, Y1), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(Xo - tW / 2, Y1), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(Xo - tW / 2, Y2), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(Xo + tW / 2, Y2), 0, 0, 0)
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_Typical_Bar_with_Round"
    ''' <summary>
    ''' Rounded version of Add_Typical_Bar. The two corners on the left are cut back by SYS_Rebar_Ao
    ''' and replaced by quarter circles of that radius.
    ''' </summary>
    Public Sub Add_Typical_Bar_with_Round(ByVal Xo As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal)
        Dim tW As Decimal = SYS_Rebar_Doan_Be_Moc_Draw
        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(Xo + tW / 2, Y1), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(Xo - tW / 2 + SYS_Rebar_Ao, Y1), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(Xo - tW / 2, Y1 - SYS_Rebar_Ao), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(Xo - tW / 2, Y2 + SYS_Rebar_Ao), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(Xo - tW / 2 + SYS_Rebar_Ao, Y2), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(Xo + tW / 2, Y2), 0, 0, 0)
            '---Lam goc tron lai 
            acPoly.SetBulgeAt(1, 0.41421356237309515)
            acPoly.SetBulgeAt(3, 0.41421356237309515)
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_L_Bar_Y"
    ''' <summary>
    ''' Draws an L bar: a vertical leg at Xo from Y1 down to Y2, a rounded corner of radius
    ''' SYS_Rebar_Ao, and a foot of length tW to the left when is_Left is True, otherwise to the
    ''' right. Add_Column_Rebar uses it for column bars anchored at their foot.
    ''' </summary>
    Public Sub Add_L_Bar_Y(ByVal Xo As Decimal, ByVal Y1 As Decimal, _
                             ByVal Y2 As Decimal, ByVal is_Left As Boolean)
        Dim tW As Decimal = SYS_Rebar_Doan_Be_Moc_Draw
        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            If is_Left = True Then
                acPoly.AddVertexAt(0, New Point2d(Xo, Y1), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Y2 + SYS_Rebar_Ao), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo - SYS_Rebar_Ao, Y2), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo - tW, Y2), 0, 0, 0)
                '---Lam goc tron lai 
                acPoly.SetBulgeAt(1, -0.41421356237309515)

            Else
                acPoly.AddVertexAt(0, New Point2d(Xo, Y1), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Y2 + SYS_Rebar_Ao), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo + SYS_Rebar_Ao, Y2), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo + tW, Y2), 0, 0, 0)
                '---Lam goc tron lai 
                acPoly.SetBulgeAt(1, 0.41421356237309515)
            End If
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region

#Region "Add_L_Bar"
    ''' <summary>
    ''' Draws an L of two straight legs meeting at (Xo,Yo): one leg goes Dx along X and the other Dy
    ''' along Y. Dx or Dy of zero takes the non-positive branch.
    ''' </summary>
    Public Sub Add_L_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal Dx As Decimal, ByVal Dy As Decimal)
        Dim P1X, P1Y As Decimal
        Dim P2X, P2Y As Decimal
        Dim P3X, P3Y As Decimal
        ' The four branches pick which leg is drawn first so that the path always turns clockwise
        ' at the corner. For Dx > 0 and Dy > 0 it runs from (Xo+Dx, Yo) to the corner and then up.
        ' Add_L_Bar_with_Round relies on this fixed turning direction.
        If Dx > 0 Then
            If Dy > 0 Then
                P1X = Xo + Dx
                P1Y = Yo
                P2X = Xo
                P2Y = Yo
                P3X = Xo
                P3Y = Yo + Dy
            Else
                P1X = Xo
                P1Y = Yo + Dy
                P2X = Xo
                P2Y = Yo
                P3X = Xo + Dx
                P3Y = Yo
            End If
        Else
            If Dy > 0 Then
                P1X = Xo
                P1Y = Yo + Dy
                P2X = Xo
                P2Y = Yo
                P3X = Xo + Dx
                P3Y = Yo
            Else
                P1X = Xo + Dx
                P1Y = Yo
                P2X = Xo
                P2Y = Yo
                P3X = Xo
                P3Y = Yo + Dy
            End If
        End If

        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ''Add a polyline with two segments (3 points)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(P1X, P1Y), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(P2X, P2Y), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(P3X, P3Y), 0, 0, 0)
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#Region "Add_L_Bar_with_Round"
    ''' <summary>
    ''' Rounded counterpart of Add_L_Bar. The corner is cut back by SYS_Rebar_Ao on both legs, into
    ''' the quadrant the legs occupy, and replaced with a quarter circle of that radius. With Dx =
    ''' 500, Dy = 300 and Ao = 30 at the origin the vertices are (500,0), (30,0), (0,30) and
    ''' (0,300).
    ''' </summary>
    Public Sub Add_L_Bar_with_Round(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal Dx As Decimal, ByVal Dy As Decimal)
        Dim P1X, P1Y As Decimal
        Dim P2X, P2Y As Decimal
        Dim P3X, P3Y As Decimal
        Dim P4X, P4Y As Decimal
        If Dx > 0 Then
            If Dy > 0 Then
                P1X = Xo + Dx
                P1Y = Yo
                P2X = Xo + SYS_Rebar_Ao
                P2Y = Yo
                P3X = Xo
                P3Y = Yo + SYS_Rebar_Ao
                P4X = Xo
                P4Y = Yo + Dy
            Else
                P1X = Xo
                P1Y = Yo + Dy
                P2X = Xo
                P2Y = Yo - SYS_Rebar_Ao
                P3X = Xo + SYS_Rebar_Ao
                P3Y = Yo
                P4X = Xo + Dx
                P4Y = Yo
            End If
        Else
            If Dy > 0 Then
                P1X = Xo
                P1Y = Yo + Dy
                P2X = Xo
                P2Y = Yo + SYS_Rebar_Ao
                P3X = Xo - SYS_Rebar_Ao
                P3Y = Yo
                P4X = Xo + Dx
                P4Y = Yo
            Else
                P1X = Xo + Dx
                P1Y = Yo
                P2X = Xo - SYS_Rebar_Ao
                P2Y = Yo
                P3X = Xo
                P3Y = Yo - SYS_Rebar_Ao
                P4X = Xo
                P4Y = Yo + Dy
            End If
        End If

        '------------------------------------------------------------------'
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(P1X, P1Y), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(P2X, P2Y), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(P3X, P3Y), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(P4X, P4Y), 0, 0, 0)
            '---Lam goc tron lai 
            acPoly.SetBulgeAt(1, -0.41421356237309515)
            acPoly.Layer = "LA.TC"
            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            acTrans.Commit()
        End Using
    End Sub
#End Region
#End Region

#Region "COLUMN"

#Region "Add_Column_Rebar"
    ''' <summary>
    ''' Draws the vertical bars and ties of one column in elevation, with their leaders and labels.
    ''' Footing data comes from the first row of Data_Pilecap_Table, the top-bar option from the
    ''' first row of Data_Rebar_Table, and the column's own sizes, grid counts, diameters and marks
    ''' from tRow. Xo and Yo set the origin of the elevation; bars rise above Yo and ties run down
    ''' from it.
    ''' </summary>
    Public Sub Add_Column_Rebar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tRow As System.Data.DataRow, ByVal is_X_Section As Boolean)

        Dim tCX, tCY As Integer
        Dim cx, cy As Integer
        Dim x, y As Integer
        Dim ncx, ncy As Integer
        Dim is_single As Integer
        Dim f1, sh1, f2, sh2, f3, sh3 As Integer
        Dim a3 As Integer
        Dim ctx, cty As Integer 'ctx,cty la vi tri tuong doi giua thep dai va thep neo goc
        '----Thong tin dai cot
        tCX = Data_Pilecap_Table.Rows(0)("lx") 'Dai theo X
        tCY = Data_Pilecap_Table.Rows(0)("ly") 'Dai theo Y
        Dim tCH As Integer = Data_Pilecap_Table.Rows(0)("h") 'Chieu cao cot
        Dim is_lap_at_bottom As Boolean = Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        Dim lap_lenght As Integer = Data_Pilecap_Table.Rows(0)("lap_lenght")
        Dim tHT As Integer = Data_Pilecap_Table.Rows(0)("ht") 'Chieu cao tuong dam
        '--Neu lay theo truc y thi x y doi cho nhau
        If is_X_Section = False Then
            ' For a Y section the footing sizes, and below the column size and position, are
            ' passed to Trao_Doi_Gia_Tri2 in pairs, so that the X-based code that follows serves
            ' the other direction.
            Trao_Doi_Gia_Tri2(tCX, tCY)
        End If
        '----Thong tin thep
        Dim is_have_top_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_top_bar")
        '----Thong tin cot
        cx = tRow("cx") 'Dai theo X
        cy = tRow("cy") 'Dai theo Y
        x = tRow("x") 'Toa do x
        y = tRow("y") 'Toa do y
        ncx = tRow("ncx")
        ncy = tRow("ncy")
        is_single = tRow("is_single")
        f1 = tRow("f1")
        sh1 = tRow("sh1")
        f2 = tRow("f2")
        sh2 = tRow("sh2")
        f3 = tRow("f3")
        a3 = tRow("a3")
        sh3 = tRow("sh3")
        '-----------------------------------------------
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(cx, cy)
            Trao_Doi_Gia_Tri2(x, y)
        End If
        '---Kiem tra xem coi dam roi theo nao chon:
        ctx = 2 '=> Bat dau tu 2
        ' ctx records which footing edge the column touches. It is 1 when the left face is flush
        ' with the edge, for example tCX = 2000, cx = 400 and x = -800 giving |-1000| = 1000. It
        ' is 3 when the right face is flush, x = 800 giving 1000. It stays 2 otherwise, and the
        ' second test wins if both hold.
        If tCX / 2 = Math.Abs(x - cx / 2) Then ctx = 1
        If tCX / 2 = x + cx / 2 Then ctx = 3
        ' Xe1 and Xe2 are the heights above Yo where the first and second bar groups end. With
        ' lap_lenght = 40 and f1 = 20 they are 800 and 1600. When the lap is not at the bottom
        ' they are taken from the wall height instead: tHT = 1000 gives 400 and 1400.
        Dim Xe1 As Integer = lap_lenght * f1
        Dim Xe2 As Integer = 2 * lap_lenght * f1
        If is_lap_at_bottom = False Then
            Xe1 = tHT / 2 - 5 * f1
            Xe2 = tHT / 2 + (lap_lenght + 5) * f1
        End If
        '----Bat dau ve thep dung: 
        '---1: Tinh toan toa do
        Dim bar1x1, bar2x1, bary, tOffset1, tOffset2 As Decimal
        Dim tText As String = ""
        Dim tOffset As Decimal = 50
        ' The two bar lines sit SYS_Rebar_Ao inside the column faces. bary and tOffset1 are the
        ' tops of the two groups, and tOffset2 is the common foot level measured down from Yo by
        ' the height h.
        bar1x1 = x + Xo - cx / 2 + SYS_Rebar_Ao
        bar2x1 = x + Xo + cx / 2 - SYS_Rebar_Ao
        bary = Yo + Xe1
        tOffset1 = Yo + Xe2
        tOffset2 = Yo - tCH + 100 + SYS_Rebar_Ao + 2 * SYS_Rebar_Ao_2

        '----------------------------------------------
        Dim tSH_Length As Integer = 100
        ' 2 ncx + 2 ncy - 4 counts bars around the perimeter of an ncx by ncy grid without
        ' counting corners twice; 4 by 3 gives 10. The value is always even, so the halving for
        ' two groups is exact.
        Dim tSL_BARS As Integer = 2 * ncx + 2 * ncy - 4
        If is_single = False Then tSL_BARS = tSL_BARS / 2

        Dim tBarText As String = ""
        Dim tBarX As Decimal = x + Xo - cx / 2 - 375
        ' A nonzero is_single draws both bars to the same top under one label. Zero splits them
        ' into two groups with separate marks, diameters and tops, each labelled with half the
        ' count.
        If is_single <> 0 Then
            Select Case ctx
                Case 1
                    ' The foot direction follows ctx. When the column touches the left edge both
                    ' feet turn right, and when it touches the right edge both turn left;
                    ' otherwise each foot turns outward from its own face.
                    Add_L_Bar_Y(bar1x1, bary, tOffset2, False)
                    Add_L_Bar_Y(bar2x1, bary, tOffset2, False)
                Case 2
                    Add_L_Bar_Y(bar1x1, bary, tOffset2, True)
                    Add_L_Bar_Y(bar2x1, bary, tOffset2, False)
                Case 3
                    Add_L_Bar_Y(bar1x1, bary, tOffset2, True)
                    Add_L_Bar_Y(bar2x1, bary, tOffset2, True)
            End Select
            Add_SoThep2(tBarX - kc_duongtron, bary - tSH_Length, sh1)
            tBarText = CStr(tSL_BARS) + "%%c" + CStr(f1)
            Add_Text_L_SMText2(tBarX + 25, bary - tSH_Length + 20, tBarText)

            ' The leader runs 100 below the bar top from 375 left of the column to the second bar,
            ' with a tick at each bar it crosses.
            Add_Line2(tBarX, bary - tSH_Length, bar2x1, bary - tSH_Length, "LA.KHAC")
            Add_Stick2(bar1x1, bary - tSH_Length)
            Add_Stick2(bar2x1, bary - tSH_Length)
        Else
            Select Case ctx
                Case 1
                    Add_L_Bar_Y(bar1x1, bary, tOffset2, False)
                    ' In the two-group case the second bar rises to tOffset1, so it extends past
                    ' the first bar's top.
                    Add_L_Bar_Y(bar2x1, tOffset1, tOffset2, False)
                Case 2
                    Add_L_Bar_Y(bar1x1, bary, tOffset2, True)
                    Add_L_Bar_Y(bar2x1, tOffset1, tOffset2, False)
                Case 3
                    Add_L_Bar_Y(bar1x1, bary, tOffset2, True)
                    Add_L_Bar_Y(bar2x1, tOffset1, tOffset2, True)
            End Select
            '---phan 1:
            Add_SoThep2(tBarX - kc_duongtron, bary - tSH_Length, sh1)
            tBarText = CStr(tSL_BARS) + "%%c" + CStr(f1)
            Add_Text_L_SMText2(tBarX + 25, bary - tSH_Length + 20, tBarText)
            ' Each group's leader reaches only its own bar, so each ticks a single bar.
            Add_Line2(tBarX, bary - tSH_Length, bar1x1, bary - tSH_Length, "LA.KHAC")
            Add_Stick2(bar1x1, bary - tSH_Length)
            '---Phan 2:
            Add_SoThep2(tBarX - kc_duongtron, tOffset1 - tSH_Length, sh2)
            tBarText = CStr(tSL_BARS) + "%%c" + CStr(f2)
            Add_Text_L_SMText2(tBarX + 25, tOffset1 - tSH_Length + 20, tBarText)
            Add_Line2(tBarX, tOffset1 - tSH_Length, bar2x1, tOffset1 - tSH_Length, "LA.KHAC")
            Add_Stick2(bar2x1, tOffset1 - tSH_Length)
        End If
        '---PHAN 3:THEP DAI Tinh toan toa do
        Dim ncb As Integer = Int((tCH - 200) / a3) + 1 'so cot bien
        If is_have_top_bar = True Then
            ncb = Int((tCH - 300) / a3) + 1 'so cot bien
        End If
        Dim bar3x, bar3y, tBarZ As Decimal
        ' The tie leader's vertical runs one third of the way from the first bar toward the
        ' second.
        bar3x = bar1x1 * 2 / 3 + bar2x1 / 3 'Duong thep dai o giua
        ' The tie label height is the lower of Yo + 375 and 125 below the main bar leader, so the
        ' two labels never overlap.
        bar3y = Math.Min(Yo + 375, bary - tSH_Length - 125) 'Duong cot thep tieu bieu
        tBarZ = Yo - 50
        If is_have_top_bar = True Then
            tBarZ = Yo - 100
        End If
        '----- Ve cac duong tieu bieu:
        For i = 1 To ncb
            ' Ties start at tBarZ, 50 below Yo, or 100 below it when there is a top bar, and step
            ' down by a3.
            Dim bar3y1 As Decimal = tBarZ - (i - 1) * a3
            Add_Line2(bar1x1, bar3y1, bar2x1, bar3y1, "LA.TC")
        Next
        '---- Viet Text cua duong tieu bieu
        Add_SoThep2(tBarX - kc_duongtron, bar3y, sh3)
        tBarText = "%%c" + CStr(f3) + SYS_Rebar_ASymbol + CStr(a3)
        Add_Text_L_SMText2(tBarX + 25, bar3y + 20, tBarText)
        '---Ve thep thich hop
        Add_Line2(tBarX, bar3y, bar3x, bar3y, "LA.KHAC")
        ' The vertical leader spans from the label level down to the lowest tie, with ticks at the
        ' first and last tie.
        Add_Line2(bar3x, bar3y, bar3x, tBarZ - (ncb - 1) * a3, "LA.KHAC")
        Add_Stick2(bar3x, tBarZ)
        Add_Stick2(bar3x, tBarZ - (ncb - 1) * a3)
    End Sub


#End Region
#Region "Add_Column_Section"
    ''' <summary>
    ''' Draws one column cross-section whose top edge is at Yo and which is centred horizontally on
    ''' Xo, with dimensions below and to the right, a stirrup, bar markers, three labelled leaders
    ''' and a section title Ten_MC-Ten_MC. With cx = 400 and cy = 600 the outline runs from (Xo-200,
    ''' Yo) to (Xo+200, Yo-600).
    ''' </summary>
    Public Sub Add_Column_Section(ByVal Xo As Decimal, ByVal Yo As Decimal, _
                                  ByVal tRow As System.Data.DataRow, ByVal Ten_MC As Integer)
        '----------------------------------------------------------------
        Dim cx As Integer = tRow("cx") 'Dai theo x
        Dim cy As Integer = tRow("cy") 'Dai theo y
        Dim x As Integer = tRow("x")
        Dim y As Integer = tRow("y")
        Dim ncx As Integer = tRow("ncx")
        Dim ncy As Integer = tRow("ncy")
        Dim is_single As Integer = tRow("is_single")
        '---tham so cac thanh thep trong cot: thanh thep goc
        Dim f1 As Integer = tRow("f1") 'gia tri f1
        Dim sh1 As Integer = tRow("sh1") 'gia tri sh1
        Dim f2 As Integer = tRow("f2") 'gia tri f2
        Dim sh2 As Integer = tRow("sh2") 'gia tri sh2
        '---tham so cac thanh thep trong cot: thanh thep dai
        Dim f3 As Integer = tRow("f3") 'gia tri f3
        Dim a3 As Integer = tRow("a3") 'gia tri a3
        Dim sh3 As Integer = tRow("sh3") 'gia tri sh3
        '-----Bat dau ve cot:
        Dim acPArray As New ArrayList
        acPArray.Add(New Point2d(Xo - cx / 2, Yo))
        acPArray.Add(New Point2d(Xo + cx / 2, Yo))
        acPArray.Add(New Point2d(Xo + cx / 2, Yo - cy))
        acPArray.Add(New Point2d(Xo - cx / 2, Yo - cy))
        acPArray.Add(New Point2d(Xo - cx / 2, Yo))
        ' The first corner is repeated to close the outline.
        Add_PLine2c(acPArray, "LA.BT") 'Ve cot
        '--- Ve cac duong ky hieu dai 
        Add_DimX2(Xo - cx / 2, Xo + cx / 2, Yo - cy - 100, -SYS_D_DimFoot12)
        Add_DimY2(Xo + cx / 2 + 100, Yo, Yo - cy, SYS_D_DimFoot12)
        '----Ve stirrup:
        Add_Stirrup_Rec(Xo - cx / 2 + 30, Yo - cy + 30, Xo + cx / 2 - 30, Yo - 30)
        '-----ve cac duong thep:
        Dim sobars As Integer = 2 * ncx + 2 * ncy - 4 'so luong thanh bars
        ' The halving only changes the count printed in the labels; the marker loop below still
        ' visits every perimeter position.
        If is_single = False Then
            sobars = sobars / 2
        End If
        '-----ve cac duong tinh toan:
        For i = 1 To 2 * ncx + 2 * ncy - 4
            ' Only -1, the VB value of True, gives uniform BLOCK.TC markers. Any other value
            ' alternates between the block and the small circle, chosen by Check_So_Chan2 for each
            ' position i.
            If is_single = -1 Then
                ' Return_Rebar_Coord gives the i-th perimeter bar position from the section's
                ' top-left corner (Xo - cx / 2, Yo) and the grid counts.
                Dim nodeXY As Point2d = Return_Rebar_Coord(Xo - cx / 2, Yo, cx, cy, ncx, ncy, i)
                Add_SNode2(nodeXY.X, nodeXY.Y)
            Else
                Dim nodeXY As Point2d = Return_Rebar_Coord(Xo - cx / 2, Yo, cx, cy, ncx, ncy, i)
                If Check_So_Chan2(i) = False Then
                    Add_SNode2(nodeXY.X, nodeXY.Y)
                Else
                    Add_SNode2_2(nodeXY.X, nodeXY.Y)
                End If
            End If
        Next
        '------------------------------------------------------------
        Dim BarX As Decimal = Xo - cx / 2 - 375
        ' Despite its name BarY1 is an X coordinate, 52 in from the left face. With BarY2, 52
        ' below the top face, it marks the corner bar the first leader points to.
        Dim BarY1 As Decimal = Xo - cx / 2 + 52 'Chieu dai thep neo goc
        Dim BarY2 As Decimal = Yo - 52 'Chieu dai thep neo goc
        Dim BarO1 As Decimal = 100
        Dim BarO2 As Decimal = BarO1 + 125
        Dim tText As String = ""
        '----ve thep goc:
        Add_SoThep2(BarX - kc_duongtron, Yo + BarO1, sh1)
        tText = CStr(sobars) + "%%c" + CStr(f1)
        Add_Text_L_SMText2(BarX + 25, Yo + BarO1 + 20, tText)
        '---Ve duong de chose chieu dai thep
        Add_Line2(BarX, Yo + BarO1, BarY1 - BarO1 * 0.5, Yo + BarO1, "LA.KHAC")
        Add_Line2(BarY1, BarY2, BarY1 - BarO1 * 0.5, Yo + BarO1, "LA.KHAC")
        Add_Circle2c(BarY1, BarY2, 30, "LA.KHAC")
        '-----ve cac duong thep tuong tu:
        If is_single = False Then
            ' The second group's leader targets the second perimeter position, taking its X from
            ' Return_Rebar_Coord and reusing BarY2 for its height. It runs 225 above the section.
            Dim AddedPt As Point2d = Return_Rebar_Coord(Xo - cx / 2, Yo, cx, cy, ncx, ncy, 2)
            Dim BarY3 As Decimal = AddedPt.X
            Add_SoThep2(BarX - kc_duongtron, Yo + BarO2, sh2)
            tText = CStr(sobars) + "%%c" + CStr(f2)
            Add_Text_L_SMText2(BarX + 25, Yo + BarO2 + 20, tText)
            '---Ve duong de chose chieu dai thep
            Add_Line2(BarX, Yo + BarO2, BarY3 - BarO2 * 0.5, Yo + BarO2, "LA.KHAC")
            Add_Line2(BarY3, BarY2, BarY3 - BarO2 * 0.5, Yo + BarO2, "LA.KHAC")
            Add_Circle2c(BarY3, BarY2, 30, "LA.KHAC")
        End If
        '----ve thep thon:
        Add_SoThep2(BarX - kc_duongtron, Yo - cy / 2, sh3)
        tText = "%%c" + CStr(f3) + SYS_Rebar_ASymbol + CStr(a3)
        Add_Text_L_SMText2(BarX + 25, Yo - cy / 2 + 20, tText)
        ' The tie leader runs at mid-height to the inside of the left face, where a tick marks the
        ' stirrup.
        Add_Line2(BarX, Yo - cy / 2, Xo - cx / 2 + SYS_Rebar_Ao, Yo - cy / 2, "LA.KHAC")
        Add_Stick2(Xo - cx / 2 + SYS_Rebar_Ao, Yo - cy / 2)
        '----Ve text o duoi cot 
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, Yo - cy - 600, "%%uMẶT CẮT " + CStr(Ten_MC) + "-" + CStr(Ten_MC), "LA.TEXT")
    End Sub
#End Region


#End Region

#Region "BEAM"

#Region "Add_Beam_X"
    ''' <summary>
    ''' Draws the stub of a beam meeting a horizontal face at height Y: two 100-long side lines at
    ''' X1 and X2, going up when is_Up is True and down otherwise, joined by a break line across
    ''' their free ends.
    ''' </summary>
    Public Sub Add_Beam_X(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal is_Up As Boolean)
        '-----------------------------------------------------------------------------
        '---if is_Up Then le dam  & rong
        If is_Up = True Then
            Add_Line2(X1, Y, X1, Y + 100, "LA.BT") 'Trai
            Add_Line2(X2, Y, X2, Y + 100, "LA.BT") 'Phai
            Add_BreakLineX2(X1, X2, Y + 100) 'Line for b
        Else
            Add_Line2(X1, Y, X1, Y - 100, "LA.BT") 'Trai
            Add_Line2(X2, Y, X2, Y - 100, "LA.BT") 'Phai
            Add_BreakLineX2(X1, X2, Y - 100) 'Line for b
        End If
    End Sub
#End Region

#Region "Add_Beam_Y"
    ''' <summary>
    ''' Vertical counterpart of Add_Beam_X. It draws two 100-long stubs at Y1 and Y2 from abscissa
    ''' X, to the right when is_Right is True and to the left otherwise, closed by a vertical break
    ''' line.
    ''' </summary>
    Public Sub Add_Beam_Y(ByVal X As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal is_Right As Boolean)
        '-----------------------------------------------------------------------------
        If is_Right = True Then
            Add_Line2(X, Y1, X + 100, Y1, "LA.BT") 'Tren
            Add_Line2(X, Y2, X + 100, Y2, "LA.BT") 'Duoi
            Add_BreakLineY2(X + 100, Y1, Y2) 'Line for b
        Else
            Add_Line2(X, Y1, X - 100, Y1, "LA.BT") 'Tren
            Add_Line2(X, Y2, X - 100, Y2, "LA.BT") 'Duoi
            Add_BreakLineY2(X - 100, Y1, Y2) 'Line for b
        End If
    End Sub
#End Region

#End Region

#End Region
End Module
