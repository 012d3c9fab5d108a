' Exports the selected AutoCAD 3D solids to an IFC file, turning each solid into an axis-aligned
' box element placed on a building storey. The storeys come from TangZManager.LoadTangZ, or
' failing that from the XData of a story block in the drawing, or else a single storey at
' elevation 0. A first pass over the selection finds the model's overall extents, whose X/Y
' minimum becomes the shifted origin. A second pass classifies each solid by its XData application
' names, creates the IFC element with placement, geometry, colour and a property set, and records
' how many land on each storey. The file is written only after both passes finish.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports GeometryGym.Ifc
Imports Microsoft.Win32

Namespace Global.vallavan.Tao3D
Public Class IfcExportManager
    ''' <summary>
    ''' Walks the list from its end and returns the first index whose elevation, less a 100-unit
    ''' tolerance, is at or below minZ, or 0 when none qualifies. With elevations {0, 3300, 6600},
    ''' minZ 3250 is short of 6500 but meets 3200, so the result is 1; minZ -500 meets none, so the
    ''' result is 0.
    ''' </summary>
    Private Shared Function FindStoreyIndex(minZ As Double, storeyElevations As List(Of Double)) As Integer
        Dim idx As Integer = 0
        For i As Integer = storeyElevations.Count - 1 To 0 Step -1
            If minZ >= storeyElevations(i) - 100.0 Then
                idx = i
                Exit For
            End If
        Next
        Return idx
    End Function

    Public Shared Sub ExportSelectedToIFC()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' 1. Cho phép người dùng chọn các 3DSolid
        Dim tvs() As TypedValue = {New TypedValue(0, "3DSOLID")}
        Dim selOpts As New PromptSelectionOptions()
        selOpts.MessageForAdding = vbLf & "Chọn các 3D Solid để xuất qua IFC: "
        Dim selRes As PromptSelectionResult = ed.GetSelection(selOpts, New SelectionFilter(tvs))
        If selRes.Status <> PromptStatus.OK Then Return

        ' 2. Chọn vị trí lưu file
        Dim dlg As New Microsoft.Win32.SaveFileDialog()
        dlg.Filter = "IFC Files (*.ifc)|*.ifc"
        dlg.Title = "Lưu file BIM (.ifc)"
        dlg.FileName = "sxCAD_MoHinhBIM.ifc"
        If Not dlg.ShowDialog() Then Return

        ed.WriteMessage(vbLf & "Đang phân tích dữ liệu 3D và khởi tạo thư viện IFC...")

        ' Any failure from here on, including the final write, is caught below and reported with
        ' its stack trace.
        Try
            ' 3. Khởi tạo DatabaseIfc & Core Entities
            Dim ifcDb As New DatabaseIfc()
            ' The site, project and building are chained through their constructors, so every
            ' storey and element created later hangs off this one hierarchy; the project declares
            ' millimetres as its length unit.
            Dim ifcSite As New IfcSite(ifcDb, "Vi tri Cong trinh")
            Dim ifcProject As New IfcProject(ifcSite, "sxCAD Project", IfcUnitAssignment.Length.Millimetre)
            Dim ifcBuilding As New IfcBuilding(ifcSite, "Toa nha sxCAD")

            ' 4. Tạo tầng IFC từ dữ liệu TangZManager (đúng tên + cao độ thực tế)
            Dim storeyItems As List(Of TangItem) = TangZManager.LoadTangZ()
            Dim ifcStoreys As New List(Of IfcBuildingStorey)()
            Dim storeyElevations As New List(Of Double)() ' cao độ của từng tầng

            ' The StoryBlock fallback fills the same list LoadTangZ returned, so everything below
            ' treats both sources alike.
            If storeyItems.Count = 0 Then
                ' Thử đọc từ StoryBlock trong DB
                ed.WriteMessage(vbLf & "[*] TangZManager trống, tìm StoryBlock trong bản vẽ...")
                Try
                    Dim storyMs As Point3d = Point3d.Origin
                    Dim foundRb As ResultBuffer = Nothing
                    If Not StoryManages.FindStoryBlock(db, storyMs, foundRb).IsNull AndAlso foundRb IsNot Nothing Then
                        Dim xdata() As TypedValue = foundRb.AsArray()
                        ' XData: [App Name(1001)] + [STT(1000), H.Tầng(1000), Cao độ(1000)] x N
                        Dim pi As Integer = 1
                        While pi + 2 < xdata.Length
                            If xdata(pi).TypeCode = 1000 AndAlso xdata(pi + 1).TypeCode = 1000 AndAlso xdata(pi + 2).TypeCode = 1000 Then
                                storeyItems.Add(New TangItem With {
                                    .STT = xdata(pi).Value.ToString(),
                                    .HTang = xdata(pi + 1).Value.ToString(),
                                    .CaoDo = xdata(pi + 2).Value.ToString()
                                })
                                pi += 3
                            Else
                                pi += 1
                            End If
                        End While
                        ed.WriteMessage(vbLf & $"[*] Đã đọc {storeyItems.Count} tầng từ StoryBlock XData")
                    End If
                Catch ex As Exception
                    ed.WriteMessage(vbLf & "[!] Lỗi đọc StoryBlock: " & ex.Message)
                End Try
            End If

            If storeyItems.Count > 0 Then
                For Each ti As TangItem In storeyItems
                    Dim elev As Double = 0
                    ' A CaoDo value that doesn't parse leaves the elevation at 0, but the storey
                    ' is still created so that storeyElevations, ifcStoreys and storeyItems keep
                    ' the same indices.
                    Double.TryParse(ti.CaoDo, elev)
                    storeyElevations.Add(elev)
                    Dim storeyName As String = "Tang " & ti.STT & " (CD: " & ti.CaoDo & ")"
                    Dim ifcStorey As New IfcBuildingStorey(ifcBuilding, storeyName, elev)
                    ifcStoreys.Add(ifcStorey)
                Next
                ed.WriteMessage(vbLf & $"[*] Đã tạo {ifcStoreys.Count} tầng IFC")
            Else
                ' Không tìm thấy tầng: dùng tầng mặc định
                storeyElevations.Add(0.0)
                Dim defaultStorey As New IfcBuildingStorey(ifcBuilding, "Tang Co So", 0.0)
                ifcStoreys.Add(defaultStorey)
                ed.WriteMessage(vbLf & "[*] Không tìm thấy dữ liệu tầng, dùng tầng mặc định")
            End If

            ' 5. Tính gốc tham chiếu (Min point của tất cả objects)
            Dim ifcGeomSub As IfcGeometricRepresentationSubContext = Nothing
            ' If the body sub-context can't be created, it stays Nothing and the shape
            ' representations are left without an explicit context.
            Try
                ifcGeomSub = ifcDb.Factory.SubContext(IfcGeometricRepresentationSubContext.SubContextIdentifier.Body)
            Catch
            End Try

            ' Maps a storey index to the number of elements placed on it, for the summary log at
            ' the end.
            Dim storeyCounts As New Dictionary(Of Integer, Integer)()

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ids() As ObjectId = selRes.Value.GetObjectIds()
                ed.WriteMessage(vbLf & $"[*] Đã tìm thấy {ids.Length} objects để xử lý...")

                ' === PASS 1: Tính min point toàn model để shift gốc ===
                Dim absMinX As Double = Double.MaxValue
                Dim absMinY As Double = Double.MaxValue
                Dim absMinZ As Double = Double.MaxValue
                Dim absMaxX As Double = Double.MinValue
                Dim absMaxY As Double = Double.MinValue
                Dim absMaxZ As Double = Double.MinValue

                For Each objIdInfo As ObjectId In ids
                    Dim solid3dInfo = TryCast(tr.GetObject(objIdInfo, OpenMode.ForRead), Solid3d)
                    If solid3dInfo IsNot Nothing Then
                        Dim extI As Extents3d = solid3dInfo.GeometricExtents
                        If extI.MinPoint.X < absMinX Then absMinX = extI.MinPoint.X
                        If extI.MinPoint.Y < absMinY Then absMinY = extI.MinPoint.Y
                        If extI.MinPoint.Z < absMinZ Then absMinZ = extI.MinPoint.Z
                        If extI.MaxPoint.X > absMaxX Then absMaxX = extI.MaxPoint.X
                        If extI.MaxPoint.Y > absMaxY Then absMaxY = extI.MaxPoint.Y
                        If extI.MaxPoint.Z > absMaxZ Then absMaxZ = extI.MaxPoint.Z
                    End If
                Next

                ' Gốc tham chiếu = Min point toàn model theo X, Y (giúp model gần gốc tọa độ)
                Dim refX As Double = absMinX
                Dim refY As Double = absMinY
                ' Z stays unshifted, since the storeys stand at their absolute elevations.
                Dim refZ As Double = 0.0
                ed.WriteMessage(vbLf & $"[*] Gốc tham chiếu: ({refX:F0}, {refY:F0}, {refZ:F0})")
                ed.WriteMessage(vbLf & $"[*] Kích thước model: ({absMaxX - absMinX:F0} x {absMaxY - absMinY:F0} x {absMaxZ - absMinZ:F0}) mm")

                ' === PASS 2: Tạo IFC element cho từng object ===
                For Each objId As ObjectId In ids
                    Dim solidObj = TryCast(tr.GetObject(objId, OpenMode.ForRead), Solid3d)
                    If solidObj IsNot Nothing Then
                        Dim minPt As Point3d = solidObj.GeometricExtents.MinPoint
                        Dim maxPt As Point3d = solidObj.GeometricExtents.MaxPoint

                        Dim lx As Double = maxPt.X - minPt.X
                        Dim ly As Double = maxPt.Y - minPt.Y
                        Dim lz As Double = maxPt.Z - minPt.Z

                        ' Tìm tầng dựa trên Z MIN tương đối so với gốc tham chiếu
                        Dim absMinZObj As Double = minPt.Z - refZ
                        ' Because refZ is 0, absMinZObj is just the solid's bottom Z in drawing
                        ' coordinates, and it is compared to the storeys' absolute elevations.
                        Dim sIdx As Integer = FindStoreyIndex(absMinZObj, storeyElevations)
                        Dim targetStorey As IfcBuildingStorey = ifcStoreys(sIdx)
                        If Not storeyCounts.ContainsKey(sIdx) Then storeyCounts(sIdx) = 0
                        storeyCounts(sIdx) += 1

                        ' ✅ SHIFT GỐC: Tính tọa độ tương đối so với gốc tham chiếu
                        ' Z is measured from the storey's elevation, since the placement below is
                        ' relative to the storey, which stands at that elevation.
                        Dim relX As Double = minPt.X - refX
                        Dim relY As Double = minPt.Y - refY
                        ' With the bottom at Z 3250 assigned to a storey at 3300 (within the 100
                        ' tolerance), relZ is -50, so the element sits slightly below its storey's
                        ' level.
                        Dim relZ As Double = absMinZObj - storeyElevations(sIdx)

                        ' ✅ PlacementRelTo: Kết nối local placement -> storey placement
                        ' Điều này làm model hiển thị đúng BÊN TRONG tầng trong viewer IFC
                        Dim objLocation As New IfcCartesianPoint(ifcDb, relX, relY, relZ)
                        Dim objAxes As New IfcAxis2Placement3D(objLocation)
                        ' Tying the element's placement to the storey's placement means moving a
                        ' storey in the IFC also moves its elements.
                        Dim placement As New IfcLocalPlacement(targetStorey.ObjectPlacement, objAxes)

                        ' ✅ XÁC ĐỊNH LOẠI IFC DỰA TRÊN XDATA SXCAD
                        Dim isColumn As Boolean = False
                        Dim isSlab As Boolean = False
                        Dim isBeam As Boolean = False
                        Dim isFooting As Boolean = False
                        Dim isWall As Boolean = False
                        Dim isStair As Boolean = False

                        ' Đọc XData từ Solid3d để biết loại cấu kiện SXCAD
                        Dim sxXData = solidObj.XData
                        If sxXData IsNot Nothing Then
                            Dim xArr() As TypedValue = sxXData.AsArray()
                            For xi = 0 To xArr.Length - 1
                                Dim tv = xArr(xi)
                                If tv.TypeCode = 1001 Then
                                    Dim appName As String = tv.Value.ToString()
                                    If appName = "MIVELIA.MBD.ColumnInfor.3DSOLID" Then isColumn = True
                                    If appName = "MIVELIA.MBD.BeamInfor.3DSOLID" Then isBeam = True
                                    If appName = "MIVELIA.MBD.MongCocInfor.3DSOLID" OrElse appName = "MIVELIA.MBD.MongDonInfor.3DSOLID" Then isFooting = True
                                    ' The QTO application marks a wall only when the value right
                                    ' after its name equals TYPE_WALL.
                                    If appName = QtoXdataConsts.QTO_APP AndAlso xi + 1 < xArr.Length AndAlso CStr(xArr(xi + 1).Value) = QtoXdataConsts.TYPE_WALL Then isWall = True
                                    If appName = "MIVELIA.MBD.ThangBoInfor.3DSOLID" Then isStair = True

                                    ' For this application the next string names the component:
                                    ' SanBT or Floor make a slab, Wall or Layer a wall; any other
                                    ' value is decided by height, so a 3000-tall solid becomes a
                                    ' wall and a 500-tall one a footing.
                                    If appName = "MIVELIA.PRC.3DSOLID" Then
                                        Dim comp As String = ""
                                        If xi + 1 < xArr.Length AndAlso xArr(xi + 1).TypeCode = 1000 Then comp = xArr(xi + 1).Value.ToString()
                                        If comp = "SanBT" OrElse comp = "Floor" Then
                                            isSlab = True
                                        ElseIf comp = "Wall" OrElse comp = "Layer" Then
                                            isWall = True
                                        ElseIf lz > 1200 Then
                                            isWall = True
                                        Else
                                            isFooting = True
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' Khai báo loại cấu kiện IFC phù hợp với mục đích thi công kết cấu
                        Dim ifcElem As IfcProduct = Nothing
                        Dim elemTypeName As String = ""
                        ' Priority is column, slab, beam, footing, wall, stair; a solid with no
                        ' recognised XData becomes a generic proxy.
                        If isColumn Then
                            ifcElem = New IfcColumn(targetStorey, placement, Nothing)
                            ifcElem.Name = "Cot sxCAD"
                            elemTypeName = "Cột"
                        ElseIf isSlab Then
                            ifcElem = New IfcSlab(targetStorey, placement, Nothing)
                            ifcElem.Name = "San sxCAD"
                            elemTypeName = "Sàn"
                        ElseIf isBeam Then
                            ifcElem = New IfcBeam(targetStorey, placement, Nothing)
                            ifcElem.Name = "Dam sxCAD"
                            elemTypeName = "Dầm"
                        ElseIf isFooting Then
                            ifcElem = New IfcFooting(targetStorey, placement, Nothing)
                            ifcElem.Name = "Mong sxCAD"
                            elemTypeName = "Móng"
                        ElseIf isWall Then
                            ifcElem = New IfcWall(targetStorey, placement, Nothing)
                            ifcElem.Name = "Tuong sxCAD"
                            elemTypeName = "Tường"
                        ElseIf isStair Then
                            ifcElem = New IfcStair(targetStorey, placement, Nothing)
                            ifcElem.Name = "Thang sxCAD"
                            elemTypeName = "Thang"
                        Else
                            ifcElem = New IfcBuildingElementProxy(targetStorey, placement, Nothing)
                            ifcElem.Name = "sxCAD_3D_Solid"
                            elemTypeName = "Khác"
                        End If

                        ' Mô tả mang đầy đủ thông tin
                        Dim storeyLabel As String = If(sIdx < storeyItems.Count, "T" & storeyItems(sIdx).STT, "T0")
                        ifcElem.Description = elemTypeName & " - " & storeyLabel & " | ID: " & objId.Handle.ToString()

                        ' Tạo hình khối mô tả
                        Dim sLoc As New IfcCartesianPoint(ifcDb, 0.0, 0.0, 0.0)
                        Dim sAxes As New IfcAxis2Placement3D(sLoc)
                        ' Only the bounding-box dimensions are exported; the solid's real shape is
                        ' reduced to this box.
                        Dim ifcBlock As New IfcBlock(sAxes, lx, ly, lz)

                        ' The representation wraps the single block and is attached to the element
                        ' through a product definition shape.
                        Dim repShape As New IfcShapeRepresentation(ifcBlock)
                        If ifcGeomSub IsNot Nothing Then
                            Try
                                ' Assigning the body sub-context is guarded separately so a
                                ' failure here still leaves the element with its shape.
                                repShape.ContextOfItems = ifcGeomSub
                            Catch
                            End Try
                        End If
                        ifcElem.Representation = New IfcProductDefinitionShape(repShape)

                        ' Thêm màu sắc từ AutoCAD vào model IFC (StyledItem)
                        Try
                            Dim bColor As Autodesk.AutoCAD.Colors.Color = solidObj.Color
                            ' AutoCAD stores 0-255 channel values while IfcColourRgb takes 0-1, so
                            ' 255 maps to 1.0 and 128 to about 0.502.
                            Dim rVal As Double = bColor.ColorValue.R / 255.0
                            Dim gVal As Double = bColor.ColorValue.G / 255.0
                            Dim bVal As Double = bColor.ColorValue.B / 255.0
                            Dim ifcCV As New IfcColourRgb(ifcDb, rVal, gVal, bVal)
                            Dim ifcSR As New IfcSurfaceStyleRendering(ifcCV)
                            Dim ifcSS As New IfcSurfaceStyle(ifcSR)
                            ifcSS.Name = ifcElem.Name & "_Color"
                            ' The styled item is constructed to link the colour to the block and
                            ' is not referenced again.
                            Dim ifcStyle As New IfcStyledItem(ifcBlock, ifcSS)
                        Catch ex As Exception
                        End Try

                        Dim vol As Double = 0.0
                        ' If the volume can't be computed, vol stays 0 and the property is still
                        ' written.
                        Try
                            vol = solidObj.MassProperties.Volume
                        Catch
                        End Try

                        Dim pSet As New IfcPropertySet(ifcDb, "sxCAD_Quantities")
                        ' Dividing by 1e9 turns cubic millimetres into cubic metres, so a 1000 x
                        ' 1000 x 1000 solid reports 1.0.
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "The tich thuc (Volume m3)", New IfcVolumeMeasure(vol / 1000000000.0)))
                        ' Sizes and coordinates are written in drawing units and labelled mm, as the
                        ' project unit assignment is.
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "Chieu rong (Width X mm)", New IfcLengthMeasure(lx)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "Chieu dai (Length Y mm)", New IfcLengthMeasure(ly)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "Chieu cao (Height Z mm)", New IfcLengthMeasure(lz)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "Tang (Storey)", New IfcLabel(storeyLabel)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "Loai cau kien", New IfcLabel(elemTypeName)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "AutoCAD Layer", New IfcLabel(solidObj.Layer)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "AutoCAD Handle", New IfcIdentifier(objId.Handle.ToString())))
                        ' These record the solid's original, unshifted minimum corner, so its
                        ' position in the drawing can be recovered after the origin shift.
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "AutoCAD X (mm)", New IfcLengthMeasure(minPt.X)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "AutoCAD Y (mm)", New IfcLengthMeasure(minPt.Y)))
                        pSet.AddProperty(New IfcPropertySingleValue(ifcDb, "AutoCAD Z (mm)", New IfcLengthMeasure(minPt.Z)))

                        ' This relationship attaches the property set to the element; the variable
                        ' is not used afterwards.
                        Dim psetRel As New IfcRelDefinesByProperties(ifcElem, pSet)
                    End If
                Next

                ' Every object was opened for read only, so committing just closes the
                ' transaction.
                tr.Commit()
            End Using

            ' 6. Ghi đĩa
            ifcDb.WriteFile(dlg.FileName)
            ed.WriteMessage(vbLf & "═══════════════════════════════════════════════════")
            ed.WriteMessage(vbLf & "ĐÃ XUẤT THÀNH CÔNG: " & dlg.FileName)
            ed.WriteMessage(vbLf & "═══════════════════════════════════════════════════")
            ' Log phân bổ tầng
            For Each kvp As KeyValuePair(Of Integer, Integer) In storeyCounts
                Dim sName As String = If(kvp.Key < storeyItems.Count, "Tầng " & storeyItems(kvp.Key).STT & " (CĐ: " & storeyItems(kvp.Key).CaoDo & ")", "Tầng cơ sở")
                ed.WriteMessage(vbLf & $"   {sName}: {kvp.Value} cấu kiện")
            Next

        Catch ex As Exception
            ed.WriteMessage(vbLf & "Lỗi khi tạo file IFC: " & ex.Message & vbLf & ex.StackTrace)
        End Try
    End Sub
End Class
End Namespace
