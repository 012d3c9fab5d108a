' Shared helpers of the mdlVeSan module that wrap AutoCAD .NET calls for the active document:
' prompts that read points or a window from the user, creation and editing of a dimension style
' named after the drawing scale, and routines that add lines, polylines and single-line text to
' model space. The prompt helpers report cancellation through the shared flag SYS_GET_OUT_SAN
' rather than through their return value, so callers read that flag right after each call. Each
' drawing helper locks the document, opens model space for write in its own transaction, appends
' one entity and commits. The XData helpers call AddRegAppTableRecord first, so the application
' name in SYS_XData_App_SAN is registered before it tags an entity. The dimension and text helpers
' look up a text style named STEXT.
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD
Partial Module mdlVeSan
    ''' <summary>
    ''' Registers regAppName in the RegAppTable if it is missing, so later XData under that name is
    ''' accepted. It takes no document lock of its own; the XData helpers below call it while they
    ''' already hold the lock and an open transaction.
    ''' </summary>
    Public Sub AddRegAppTableRecord(ByVal regAppName As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim rats As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
            ' The commit happens only when a record is added. When the name already exists, the
            ' transaction is disposed uncommitted, which is harmless because the table was only
            ' read.
            If rats.Has(regAppName) = False Then
                ' The table was opened for read to make the Has check cheap; it must be upgraded
                ' to write before Add, or Add throws.
                rats.UpgradeOpen()
                Dim ratr As New RegAppTableRecord()
                ratr.Name = regAppName
                rats.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
                tr.Commit()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Every XData written by this module is filed under this application name.
    ''' </summary>
    ''' <summary>
    ''' acText is late-bound. If setting the TextStyle property throws, the same ObjectId is written
    ''' to TextStyleID instead.
    ''' </summary>
    Public Sub SET_TEXT_STYLE_SAN(ByVal acText As Object, ByVal TextTypeTable As Object)
        ' acText is typed Object, so both property names resolve at run time, and VB late binding
        ' ignores case in member names.
        Try
            acText.TextStyle = TextTypeTable
        Catch ex As System.Exception
            acText.TextStyleID = TextTypeTable
        End Try
    End Sub
    ''' <summary>
    ''' Asks for one point and returns it with Z forced to 0. On Esc, SYS_GET_OUT_SAN becomes True
    ''' and no value is assigned, so the caller receives a default Point3d and must test the flag
    ''' instead of the point.
    ''' </summary>
    Public Function Get_Point_SAN(ByVal tText As String) As Point3d
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acPoint As Point3d
        Dim stPoint As PromptPointResult
        Dim stOptions As New PromptPointOptions("")
        stOptions.Message = vbLf & tText
        stPoint = acDoc.Editor.GetPoint(stOptions)
        acPoint = New Point3d(stPoint.Value.X, stPoint.Value.Y, 0)
        If stPoint.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_SAN = True
        Else
            SYS_GET_OUT_SAN = False
            Get_Point_SAN = acPoint
        End If
    End Function


    ''' <summary>
    ''' Collects points one prompt at a time until the user presses Enter. AllowNone makes Enter
    ''' return PromptStatus.None, which ends the loop. Unlike Get_Point_SAN, Z is kept as picked.
    ''' </summary>
    Public Function Get_Point_SAN_Array_SAN(ByVal tText As String) As Collections.ArrayList
        Dim tArray As New Collections.ArrayList
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acPoint As Point3d
        Dim stPoint As PromptPointResult
        Dim stOptions As New PromptPointOptions("")
        stOptions.Message = vbLf & tText
        stOptions.AllowNone = True
        stPoint = acDoc.Editor.GetPoint(stOptions)
        ' Enter at the first prompt gives an empty ArrayList with SYS_GET_OUT_SAN False. Esc
        ' returns the points picked so far with the flag True. For example, two picks and then Esc
        ' return two points and set the flag.
        Do Until stPoint.Status = PromptStatus.None
            acPoint = stPoint.Value
            If stPoint.Status = PromptStatus.Cancel Then
                SYS_GET_OUT_SAN = True
                Return tArray
            End If
            tArray.Add(acPoint)
            stPoint = acDoc.Editor.GetPoint(stOptions)
        Loop
        SYS_GET_OUT_SAN = False
        Return tArray
    End Function

    ''' <summary>
    ''' Same as Get_Point_SAN, but a rubber-band line is drawn from BasePoint to the cursor while
    ''' the user picks, and the result is flattened to Z = 0.
    ''' </summary>
    Public Function Get_Point_SAN_with_RLine(ByVal BasePoint As Point3d, ByVal tText As String) As Point3d
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acPoint As Point3d
        Dim stPoint As PromptPointResult
        Dim stOptions As New PromptPointOptions("")
        stOptions.Message = vbLf & tText
        stOptions.UseBasePoint = True
        stOptions.BasePoint = BasePoint
        stPoint = acDoc.Editor.GetPoint(stOptions)
        acPoint = New Point3d(stPoint.Value.X, stPoint.Value.Y, 0)
        If stPoint.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_SAN = True
        Else
            SYS_GET_OUT_SAN = False
            Get_Point_SAN_with_RLine = acPoint
        End If
    End Function

    ''' <summary>
    ''' Reads two window corners into the ByRef arguments. The first corner comes from
    ''' Get_Point_SAN, so its Z is 0. If that prompt is cancelled, the sub exits with the flag
    ''' already True and tPoint2 untouched.
    ''' </summary>
    Public Sub Get_Window_SAN(ByRef tPoint1 As Point3d, ByRef tPoint2 As Point3d)
        tPoint1 = Get_Point_SAN("Chọn điểm đầu")
        If SYS_GET_OUT_SAN Then Exit Sub
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim stPoint As PromptPointResult
        ' GetCorner draws a rectangle from tPoint1 to the cursor. The second corner is not
        ' flattened, and it is written before the status is tested.
        Dim pco As PromptCornerOptions = New PromptCornerOptions(vbLf _
                                    & "Chọn điểm cuối", tPoint1)
        stPoint = acDoc.Editor.GetCorner(pco)
        tPoint2 = stPoint.Value
        If stPoint.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_SAN = True
            Exit Sub
        Else
            SYS_GET_OUT_SAN = False
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Creates the dimension style "SDIM" followed by the scale, for example "SDIM100" for 100,
    ''' only when it is absent. An existing style is left as it is and the empty transaction is
    ''' still committed. The text style STEXT and the block _ArchTick must already exist, because
    ''' the table indexers used below throw on a missing name.
    ''' </summary>
    Public Sub Create_Dim_Style_SAN(ByVal Draw_Scale_SAN As Integer)
        Dim DimStyle_Name_SAN As String = "SDIM" & Draw_Scale_SAN
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim blkTbl As BlockTable
                blkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim blktblrec As BlockTableRecord
                blktblrec = tr.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                Dim acDimStyle As DimStyleTable
                acDimStyle = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)

                If acDimStyle.Has(DimStyle_Name_SAN) = True Then
                Else
                    Dim tTextStyleTable As TextStyleTable
                    tTextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                    ' DimStyleTable was opened for read; the upgrade is needed before Add.
                    If acDimStyle.IsWriteEnabled = False Then
                        acDimStyle.UpgradeOpen()
                    End If

                    Dim TheTableRecord As New DimStyleTableRecord
                    TheTableRecord.Name = DimStyle_Name_SAN

                    With TheTableRecord
                        .Dimtxsty = tTextStyleTable("STEXT")
                        .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 60)
                        .Dimtxt = 2.5
                        ' The sizes below are paper sizes that Dimscale multiplies. At scale 100,
                        ' Dimtxt 2.5 gives text 250 units high, Dimasz 1 gives ticks of 100,
                        ' Dimexe 1.2 extends extension lines by 120, and Dimgap 1 leaves a gap of
                        ' 100.
                        .Dimscale = Draw_Scale_SAN
                        .Dimaltd = 0
                        .Dimalttd = 0
                        .Dimalttz = 13
                        .Dimaltz = 13
                        .Dimblk = blkTbl("_ArchTick")
                        .Dimblk1 = blkTbl("_ArchTick")
                        .Dimasz = 1
                        .Dimcen = 0
                        .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimdle = 1
                        .Dimtofl = True
                        ' Baseline spacing is set straight to the scale, so at 100 successive
                        ' baseline dimensions sit 100 units apart.
                        .Dimdli = Draw_Scale_SAN
                        .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                        .Dimexe = 1.2
                        .Dimexo = 0
                        .Dimtmove = 2
                        .Dimdec = 0
                        .Dimtix = True
                        .Dimtih = False
                        .Dimgap = 1
                        .Dimtoh = False
                        .Dimtad = 1
                        .Dimtdec = 0
                        .Dimtzin = 13
                        .Dimzin = 13
                    End With

                    ' The record must be added to the table before AddNewlyCreatedDBObject, so
                    ' that it has an owner when the transaction takes it over.
                    acDimStyle.Add(TheTableRecord)
                    tr.AddNewlyCreatedDBObject(TheTableRecord, True)
                End If

                tr.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds the style name from SYS_Draw_Scale_SAN_SAN, so that value must match the one given to
    ''' Create_Dim_Style_SAN. At scale 50 this edits "SDIM50" and sets Dimtxt to 2.5, which Dimscale
    ''' turns into 125 drawing units.
    ''' </summary>
    Public Sub Update_Dim_Style_Theo_Chieu_Cao_Chu_Co_So()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' The table is opened for write although only the record is changed. A missing
                ' style name makes the indexer throw; the empty catch swallows that, and the
                ' commit then saves nothing new.
                Dim acDimStyle As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForWrite)
                Try
                    Dim acDimRec As DimStyleTableRecord
                    Dim tDimStyle_Name As String = "SDIM" & SYS_Draw_Scale_SAN_SAN
                    acDimRec = tr.GetObject(acDimStyle(tDimStyle_Name), OpenMode.ForWrite)
                    acDimRec.Dimtxt = 2.5
                Catch ex As System.Exception
                End Try
                tr.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Adds a line on layer tLayer at Z = 0. A zero-length line is skipped, and only X and Y are
    ''' compared because both ends are placed at Z = 0.
    ''' </summary>
    Public Sub Add_Line_SAN(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal tLayer As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim blocktbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim blockmodeltblrec As BlockTableRecord = tr.GetObject(blocktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim hline As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
                ' SetDatabaseDefaults runs first so that the explicit Layer assignment below
                ' overrides the current-layer default instead of being overwritten by it.
                hline.SetDatabaseDefaults()
                hline.Layer = tLayer
                blockmodeltblrec.AppendEntity(hline)
                tr.AddNewlyCreatedDBObject(hline, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Line_SAN, but ColorIndex overrides the ByLayer color set by the defaults. For
    ''' example, 1 draws the line red whatever the layer's color.
    ''' </summary>
    Public Sub Add_Line_SAN_with_Layer_Color(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal tLayer As String, ByVal Color_ID As Integer)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim blocktbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim blockmodeltblrec As BlockTableRecord = tr.GetObject(blocktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim hline As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
                hline.SetDatabaseDefaults()

                hline.Layer = tLayer
                hline.ColorIndex = Color_ID
                blockmodeltblrec.AppendEntity(hline)
                tr.AddNewlyCreatedDBObject(hline, True)
                tr.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds an open lightweight polyline through the points in order, with zero bulge and width,
    ''' so every segment is straight. An empty list adds nothing. Each element is cast to Point2d,
    ''' so the list must hold Point2d values.
    ''' </summary>
    Public Sub Add_PLine_SAN(ByVal pArray As ArrayList, ByVal tLayer As String)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        If pArray.Count = 0 Then Exit Sub
        Using acDoc.LockDocument()
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline
                acPoly = New Polyline
                acPoly.SetDatabaseDefaults()
                For i As Integer = 0 To pArray.Count - 1
                    Dim tpoint As Point2d = pArray(i)
                    ' Index i equals the current vertex count, so each vertex is appended after
                    ' the previous one.
                    acPoly.AddVertexAt(i, tpoint, 0, 0, 0)
                Next
                acPoly.Layer = tLayer
                acBlkTblRec.AppendEntity(acPoly)
                acTrans.AddNewlyCreatedDBObject(acPoly, True)
                acTrans.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same polyline as Add_PLine_SAN, tagged with XData holding the application name, one string
    ''' and one 16-bit integer.
    ''' </summary>
    Public Sub Add_PLine_SAN_with_XData(ByVal pArray As ArrayList, ByVal tLayer As String, ByVal XData_String As String, ByVal XData_Integer As Integer)
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        If pArray.Count = 0 Then Exit Sub
        Using acDoc.LockDocument()
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline
                acPoly = New Polyline
                acPoly.SetDatabaseDefaults()
                For i As Integer = 0 To pArray.Count - 1
                    Dim tpoint As Point2d = pArray(i)
                    acPoly.AddVertexAt(i, tpoint, 0, 0, 0)
                Next
                acPoly.Layer = tLayer
                ' XData naming an unregistered application is rejected, so registration must come
                ' before the XData assignment.
                AddRegAppTableRecord(SYS_XData_App_SAN)
                ' The application name must be the first item of the buffer. CShort limits
                ' XData_Integer to -32768..32767, and a larger value throws OverflowException
                ' here.
                Dim XDATA_BUFFER As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), SYS_XData_App_SAN),
                                                      New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), XData_String),
                                                          New TypedValue(CInt(DxfCode.ExtendedDataInteger16), CShort(XData_Integer)))
                acPoly.XData = XDATA_BUFFER

                acBlkTblRec.AppendEntity(acPoly)
                acTrans.AddNewlyCreatedDBObject(acPoly, True)
                acTrans.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes left-justified text with its insertion point at (X, Y, 0), using the text style named
    ''' TextStyle, which must exist because the indexer throws otherwise. The width factor comes
    ''' from SYS_TextStyle_Width_Factor, not from the style.
    ''' </summary>
    Public Sub Add_Text_Left_with_Height_Style_Layer(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double, ByVal TextStyle As String, ByVal tLayer As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim blocktbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim blockmodeltblrec As BlockTableRecord = tr.GetObject(blocktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim tTextStyleTable As TextStyleTable
                tTextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                Dim acText As DBText
                acText = New DBText
                acText.SetDatabaseDefaults()
                acText.Position = New Point3d(X, Y, 0)
                SET_TEXT_STYLE_SAN(acText, tTextStyleTable(TextStyle))
                acText.Height = tHeight
                acText.TextString = tText
                acText.WidthFactor = SYS_TextStyle_Width_Factor
                acText.Layer = tLayer
                blockmodeltblrec.AppendEntity(acText)
                tr.AddNewlyCreatedDBObject(acText, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes text horizontally centred on (X, Y, 0) in style STEXT on layer SYS_L_VTS_TEXT_THEP.
    ''' </summary>
    Public Sub Add_Text_THEP(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim blocktbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim blockmodeltblrec As BlockTableRecord = tr.GetObject(blocktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim tTextStyleTable As TextStyleTable
                tTextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                Dim acText As DBText
                acText = New DBText
                acText.SetDatabaseDefaults()
                ' With a non-left justification, AutoCAD places the text from AlignmentPoint, so
                ' the point goes there rather than into Position.
                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Point3d(X, Y, 0)
                SET_TEXT_STYLE_SAN(acText, tTextStyleTable("STEXT"))
                acText.Height = tHeight
                acText.TextString = tText
                acText.WidthFactor = SYS_TextStyle_Width_Factor
                acText.Layer = SYS_L_VTS_TEXT_THEP
                blockmodeltblrec.AppendEntity(acText)
                tr.AddNewlyCreatedDBObject(acText, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same centred text as Add_Text_THEP, rotated by tAngle (in radians, as DBText.Rotation uses)
    ''' and tagged with the application name and one string.
    ''' </summary>
    Public Sub Add_Text_THEP_with_XData(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double, ByVal tAngle As Double, ByVal XDATA_STRING As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim blocktbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim blockmodeltblrec As BlockTableRecord = tr.GetObject(blocktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim tTextStyleTable As TextStyleTable
                tTextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                Dim acText As DBText
                acText = New DBText
                acText.SetDatabaseDefaults()
                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.AlignmentPoint = New Point3d(X, Y, 0)
                SET_TEXT_STYLE_SAN(acText, tTextStyleTable("STEXT"))
                acText.Height = tHeight
                acText.TextString = tText
                acText.WidthFactor = SYS_TextStyle_Width_Factor
                acText.Rotation = tAngle
                acText.Layer = SYS_L_VTS_TEXT_THEP
                ' Registration must come before the XData is set. Only the name and the string are
                ' stored, with no integer, so any code reading this XData sees two items.
                AddRegAppTableRecord(SYS_XData_App_SAN)
                Dim XDATA_BUFFER As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), SYS_XData_App_SAN),
                                                        New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), XDATA_STRING))
                acText.XData = XDATA_BUFFER
                blockmodeltblrec.AppendEntity(acText)
                tr.AddNewlyCreatedDBObject(acText, True)
                tr.Commit()
            End Using
        End Using
    End Sub


End Module
