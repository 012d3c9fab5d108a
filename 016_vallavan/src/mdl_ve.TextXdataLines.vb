' Draws into model space of the active drawing: centred single-line text, plain lines, and lines
' that carry extended data under one of three registered application names. It also holds small
' helpers for prompting a point, turning a number into a letter and scaling a curve. Most drawing
' helpers take a relative point (x1,y1) and shift it by a base point (x0,y0) before creating the
' entity. Each helper opens the block table, writes model space inside its own transaction and
' commits. The xdata line helpers call AddRegAppTableRecord first, because an application name
' must exist in the RegApp table before xdata tagged with it can be stored.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.ThuVienScale
Partial Module mdl_ve

    ''' <summary>
    ''' Inserts the CAODO_SXC block at the relative point and writes a level label next to it.
    ''' Callers always get ObjectId.Null back, whatever was drawn, because ret1 is never reassigned.
    ''' </summary>
    Public Function ChenCD_R_Khac(ByVal x1 As Double, ByVal y1 As Double, ByVal CD As Double, ByVal x0 As Double, ByVal y0 As Double) As ObjectId
        Dim ret1 As ObjectId = ObjectId.Null
        Insert_Block1(x1, y1, "CAODO_SXC", x0, y0)
        ' The label sits 150 units right of and 62 units above the block point. Math.Abs is
        ' applied first, so the sign shown is always "+". For example, CD = -2500 gives 2.5 and
        ' prints "+ 2.50".
        AddTextSXC(x1 + 150, y1 + 62, "+ " + (Math.Abs(CD) / 1000).ToString("F2"), CDbl(caochu_MD()), LA_TEXT(), 0.7, 0, x0, y0, False)
        Return ret1
    End Function


    ''' <summary>
    ''' Adds one DBText, centred horizontally and vertically on (x1+x0, y1+y0), with a fixed width
    ''' factor of 0.75. Ro is in degrees: Ro = 90 becomes π/2 radians at the Rotation step.
    ''' </summary>
    Public Sub AddTextMID(ByVal x1 As Double, ByVal y1 As Double, ByVal NoiDung As String, ByVal CaoChu As Double, ByVal Ro As Double, ByVal x0 As Double, ByVal y0 As Double)
        Try
            ' Locking the document lets the write succeed when this is called from outside a
            ' command context, such as a modeless window.
            Using acLockDoc = EDs.DOC.LockDocument()
                Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
                ' Get the current database and start a transaction.
                Dim acCurDb As Database = acDoc.Database
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    ' Open the Block table for read.
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                            OpenMode.ForWrite)

                    Dim acTextStyleTbl As TextStyleTable
                    acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                    ' Define a DBText object
                    Dim objText As New DBText()
                    ' Set the default properties
                    objText.SetDatabaseDefaults()
                    objText.Position = New Point3d(x1 + x0, y1 + y0, 0)
                    ' The style is looked up by name. If SYS_TEXTSTYLE_SXC is not in the table,
                    ' the indexer throws and the Catch below runs, so the transaction is disposed
                    ' uncommitted and no text is added.
                    SET_TEXT_STYLE(objText, acTextStyleTbl(SYS_TEXTSTYLE_SXC))
                    objText.Height = CaoChu
                    objText.TextString = NoiDung
                    objText.Layer = LA_TEXT()
                    objText.WidthFactor = 0.75
                    objText.Rotation = Ro * Math.PI / 180
                    ' Add the created text to the model space
                    acBlkTblRec.AppendEntity(objText)
                    acTrans.AddNewlyCreatedDBObject(objText, True)
                    ' With TextCenter/TextVerticalMid, AutoCAD places the text by AlignmentPoint
                    ' rather than Position. These are set after the text is in the database, and
                    ' both points are given the same value so either reading lands on the centre.
                    objText.HorizontalMode = TextHorizontalMode.TextCenter
                    objText.VerticalMode = TextVerticalMode.TextVerticalMid
                    objText.AlignmentPoint = New Point3d(x1 + x0, y1 + y0, 0)
                    acTrans.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Errors only go to the command line; the caller receives no signal that nothing was
            ' drawn.
            EDs.WriteLine("Add Text: " & ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Like AddTextMID, but with integer coordinates, no base-point shift, and a caller-chosen
    ''' layer and width factor. It uses the working database without locking the document.
    ''' </summary>
    Public Function AddTextMID1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Height As Integer, ByVal NameText As String, ByVal LayerStyle As String, ByVal WidthF As Double) As DBObject
        Dim ret1 As DBObject = Nothing
        Try
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                Dim bt As BlockTable
                bt = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)

                Dim btr As BlockTableRecord
                btr = CType(tr.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(HostApplicationServices.WorkingDatabase.TextStyleTableId, OpenMode.ForRead)
                Dim objText As New DBText()
                objText.SetDatabaseDefaults()
                objText.Position = New Point3d(x1, y1, 0)
                SET_TEXT_STYLE(objText, acTextStyleTbl(SYS_TEXTSTYLE_SXC))
                objText.Height = Height
                objText.TextString = NameText
                objText.Layer = LayerStyle
                objText.WidthFactor = WidthF
                objText.HorizontalMode = TextHorizontalMode.TextCenter
                objText.VerticalMode = TextVerticalMode.TextVerticalMid
                objText.AlignmentPoint = New Point3d(x1, y1, 0)
                ' The clone is taken before AppendEntity, so the returned object is a copy that
                ' does not belong to the database. Later changes to it do not affect the drawn
                ' text.
                ret1 = objText.Clone
                btr.AppendEntity(objText)
                tr.AddNewlyCreatedDBObject(objText, True)

                tr.Commit()
            End Using
        Catch ex As Exception
            EDs.WriteLine("Add Text: " & ex.Message, "")
        End Try
        ' Returns Nothing if anything above throws, because the exception is only reported.
        Return ret1
    End Function

    ''' <summary>
    ''' Both parameters are Object, so the property set is late-bound and depends on Option Strict
    ''' being off. If assigning TextStyle throws, the same value is retried through TextStyleID.
    ''' </summary>
    Public Sub SET_TEXT_STYLE(ByVal acText As Object, ByVal TextTypeTable As Object)
        Try
            acText.TextStyle = TextTypeTable
        Catch ex As Exception
            ' acad 2004
            acText.TextStyleID = TextTypeTable
        End Try
    End Sub

    ''' <summary>
    ''' Adds number to the code of "A" (65) or "a" (97). For example, 0 gives "A", 2 with isCaps
    ''' False gives "c", and 26 goes past the alphabet to "[".
    ''' </summary>
    Public Function ToABCD(number As Integer, Optional isCaps As Boolean = True) As String
        Return ChrW(If(isCaps, 65, 97) + number).ToString
    End Function

    ''' <summary>
    ''' Scales the curve about (x, y, 0). With scaleFactor 2, a point 10 units from that centre ends
    ''' up 20 units away. The curve must already be open for write, because TransformBy changes it
    ''' in place.
    ''' </summary>
    Public Sub ScaleEntity(ent As Curve, x As Double, y As Double, scaleFactor As Double)
        Dim pt As New Point3d(x, y, 0)
        Dim mat As Matrix3d = Matrix3d.Scaling(scaleFactor, pt)
        ent.TransformBy(mat)
    End Sub

    ''' <summary>
    ''' Returns the new line's ObjectId from AppendEntity. If anything throws, such as an unknown
    ''' layer name, the message box is shown and the function returns its default ObjectId.Null.
    ''' </summary>
    Public Function Addline1(ByVal x1 As Double, _
                        ByVal y1 As Double, _
                        ByVal x2 As Double, _
                        ByVal y2 As Double, _
                        ByVal LayName As String, _
                        ByVal x0 As Double, _
                        ByVal y0 As Double, _
                        Optional xdata As ResultBuffer = Nothing) As ObjectId
        Try

            Using acLockDoc = EDs.DOC.LockDocument()
                Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument()
                ' Get the current database and start a transaction.
                Dim acCurDb As Database = acDoc.Database
                Using acTrans As Transaction = acCurDb.
                TransactionManager.StartTransaction()

                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId,
                                                           OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord

                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim acLine As New Line(New Point3d(x1 + x0, y1 + y0, 0), _
                                           New Point3d(x2 + x0, y2 + y0, 0))
                    ' Any application name inside xdata must already be registered in the RegApp
                    ' table, as the Add_Line_Xdata helpers ensure through AddRegAppTableRecord.
                    If Not (xdata Is Nothing) Then acLine.XData = xdata
                    acLine.SetDatabaseDefaults()
                    acLine.Layer = LayName

                    Addline1 = acBlkTblRec.AppendEntity(acLine)

                    acTrans.AddNewlyCreatedDBObject(acLine, True)
                    acTrans.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Every exception shows the same fixed message, whatever the actual cause.
            MsgBox("Chưa nhập đủ thông tin gõ lệnh SSETUP -> Chọn mặc định", MsgBoxStyle.Exclamation, "Err Addline")
        End Try
    End Function

    Public Sub NorlazoLoi(NoiDung As String)
        MsgBox(NoiDung, MsgBoxStyle.Exclamation, "Thông báo.")
    End Sub

    ''' <summary>
    ''' Prompts for a point and writes it to ptRet only when the status is OK; otherwise ptRet keeps
    ''' the caller's value. The first mess string is used as the prompt when present and not empty,
    ''' else the default prompt.
    ''' </summary>
    Public Function ChonDiemChen(pBase As Point3d, ByRef ptRet As Point3d, ParamArray mess As String()) As PromptStatus

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim pPointOpts As PromptPointOptions = New PromptPointOptions("")
        pPointOpts.Message = If(mess.Length > 0 AndAlso mess(0) <> String.Empty, mess(0),
            vbLf & "Chọn điểm đặt: ")
        pPointOpts.AllowNone = False
        ' A base point exactly at the origin is treated as "no base point", so no rubber-band line
        ' is drawn from (0,0,0).
        If pBase <> Point3d.Origin Then
            pPointOpts.UseBasePoint = True
            pPointOpts.BasePoint = pBase
        End If
        Dim pPointRes As PromptPointResult = acDoc.Editor.GetPoint(pPointOpts)
        ' On Cancel the return value is PromptStatus.Cancel, and SYS_GET_OUT2 is also set.
        If pPointRes.Status = PromptStatus.Cancel Then
            SYS_GET_OUT2 = True
            ChonDiemChen = PromptStatus.Cancel
        Else

            ' Any status other than Cancel, including None or Error, clears SYS_GET_OUT2 and is
            ' returned unchanged.
            SYS_GET_OUT2 = False

            ' Z is dropped to 0 before the picked point is passed to ThuVien_Scale.ToWCS.
            If pPointRes.Status = PromptStatus.OK Then ptRet = ThuVien_Scale.ToWCS(New Point3d(pPointRes.Value.X,
                                                                                pPointRes.Value.Y, 0))
            ChonDiemChen = pPointRes.Status
        End If
    End Function

    ''' <summary>
    ''' Draws one line from (X1+X0, Y1+Y0) to (X2+X0, Y2+Y0), tagged with XData_String under the
    ''' XData_mongdon application. The Decimal inputs are widened to Double when the points are
    ''' built.
    ''' </summary>
    Public Sub Add_Line_Xdata_MONGDON(ByVal X1 As Decimal, _
                        ByVal Y1 As Decimal, _
                        ByVal X2 As Decimal, _
                        ByVal Y2 As Decimal, _
                        ByVal XData_String As String, _
                        ByVal X0 As Decimal, _
                        ByVal Y0 As Decimal)
        ' Zero-length lines are skipped, so nothing is drawn and no xdata is written when both
        ' ends coincide.
        If X1 = X2 And Y1 = Y2 Then
            Exit Sub
        End If
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans1 As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans1.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans1.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acline As New Line(New Point3d(X1 + X0, Y1 + Y0, 0),
                                   New Point3d(X2 + X0, Y2 + Y0, 0))
            acline.SetDatabaseDefaults()
            ' AddRegAppTableRecord starts a transaction nested inside acTrans1 and commits it, so
            ' the name is registered before XData is assigned.
            AddRegAppTableRecord(XData_mongdon)
            ' The buffer holds the application-name group (1001) followed by one ASCII string
            ' group (1000) carrying the caller's text.
            Dim acXdata As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, XData_mongdon),
                                            New TypedValue(DxfCode.ExtendedDataAsciiString, XData_String))
            acline.XData = acXdata
            acBlkTblRec.AppendEntity(acline)
            acTrans1.AddNewlyCreatedDBObject(acline, True)
            acTrans1.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same steps as Add_Line_Xdata_MONGDON, but the xdata is tagged with the XData_MONGCOC
    ''' application name.
    ''' </summary>
    Public Sub Add_Line_Xdata_MONGCOC(ByVal X1 As Decimal, _
                        ByVal Y1 As Decimal, _
                        ByVal X2 As Decimal, _
                        ByVal Y2 As Decimal, _
                        ByVal XData_String As String, _
                        ByVal X0 As Decimal, _
                        ByVal Y0 As Decimal)
        If X1 = X2 And Y1 = Y2 Then
            Exit Sub
        End If
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans1 As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans1.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans1.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acline As New Line(New Point3d(X1 + X0, Y1 + Y0, 0),
                                   New Point3d(X2 + X0, Y2 + Y0, 0))
            acline.SetDatabaseDefaults()
            AddRegAppTableRecord(XData_MONGCOC)
            Dim acXdata As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, XData_MONGCOC),
                                            New TypedValue(DxfCode.ExtendedDataAsciiString, XData_String))
            acline.XData = acXdata
            acBlkTblRec.AppendEntity(acline)
            acTrans1.AddNewlyCreatedDBObject(acline, True)
            acTrans1.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same steps again, with xdata under XData_TL_MONGBANG and a differently named transaction.
    ''' </summary>
    Public Sub Add_Line_Xdata_MONGBANG(ByVal X1 As Decimal, _
                        ByVal Y1 As Decimal, _
                        ByVal X2 As Decimal, _
                        ByVal Y2 As Decimal, _
                        ByVal XData_String As String, _
                        ByVal X0 As Decimal, _
                        ByVal Y0 As Decimal)
        If X1 = X2 And Y1 = Y2 Then
            Exit Sub
        End If
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using tr_TL_MONGBANG As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = tr_TL_MONGBANG.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = tr_TL_MONGBANG.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acline As New Line(New Point3d(X1 + X0, Y1 + Y0, 0),
                                   New Point3d(X2 + X0, Y2 + Y0, 0))
            acline.SetDatabaseDefaults()
            AddRegAppTableRecord(XData_TL_MONGBANG)
            Dim acXdata As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, XData_TL_MONGBANG),
                                            New TypedValue(DxfCode.ExtendedDataAsciiString, XData_String))
            acline.XData = acXdata
            acBlkTblRec.AppendEntity(acline)
            tr_TL_MONGBANG.AddNewlyCreatedDBObject(acline, True)
            tr_TL_MONGBANG.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Registers regAppName in the drawing's RegApp table if it is not there yet, so calling it
    ''' repeatedly with the same name adds only one record.
    ''' </summary>
    Public Sub AddRegAppTableRecord(ByVal regAppName As String)
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurEd As Editor = acDoc.Editor
        Dim acCurDb As Database = acDoc.Database
        ' This uses the document's transaction manager. When called from the xdata line helpers,
        ' it opens a transaction nested in theirs on the same database.
        Dim acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
        Using acTrans
            ' Open the Registered Applications table for read
            Dim acRegAppTbl As RegAppTable
            acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId,
                                        OpenMode.ForRead, False)
            ' The table is upgraded to write only when a record must be added. When the name
            ' already exists, nothing is committed and disposal simply ends the read-only
            ' transaction.
            If acRegAppTbl.Has(regAppName) = False Then
                acRegAppTbl.UpgradeOpen()
                Dim acRegAppTblRec As RegAppTableRecord
                acRegAppTblRec = New RegAppTableRecord()
                acRegAppTblRec.Name = regAppName
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                acTrans.Commit()
            End If
        End Using
    End Sub

End Module
