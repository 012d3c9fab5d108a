' Draws and erases colored indicator lines in AutoCAD that link bill-of-materials table rows to
' the block references they count. BOM_BATDEN reads the shared map from table ObjectIds to item
' lists, which must already hold entries. It then picks the items of every table, or those of the
' table row under the user's click, and draws a Line from a start point to each listed block
' reference's position on a dedicated layer. BOM_TATDEN erases everything on that layer in the
' current space, so the layer name string is what ties the two commands together.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports sxCAD_NET10.Mat_Bang_Dam

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock

#Region "11. BOM Lighting & Tracking (Crosshair)"
    ' Lưu trữ danh sách BOM item hiện tại (để xử lý TAB)
    Public Class BOMWindowData
        Public Shared CurrentParams As List(Of BOMItem)
        ''' <summary>
        ''' Shared, so it keeps its contents across command calls; each list is in table row order,
        ''' because BOM_BATDEN maps table row r (r &gt;= 2) to item r - 2.
        ''' </summary>
        Public Shared TableBOMMap As New Dictionary(Of ObjectId, List(Of BOMItem))
    End Class

    ' Cập nhật tia chỉ báo BOM theo màu sắc
    <CommandMethod("BOM_BATDEN")>
    Public Sub BOM_BATDEN()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        ' Clears any pickfirst selection before prompting.
        ed.SetImpliedSelection(New ObjectId() {})

        Dim ppo As New PromptPointOptions(vbLf & "Hay clik chuot de BAT DEN: ")
        ' With AllowNone, pressing Enter returns PromptStatus.None, which switches to the global
        ' mode that shows the items of all tables.
        ppo.AllowNone = True
        Dim ppr As PromptPointResult = ed.GetPoint(ppo)

        Select Case ppr.Status
            Case PromptStatus.OK, PromptStatus.None
                ' Continue

            Case Else
                Return
        End Select

        Dim bUseGlobal As Boolean = (ppr.Status = PromptStatus.None)
        ' ptClick is only read by the hit-test branch and as the ray start point there.
        Dim ptClick As Point3d = If(bUseGlobal, Point3d.Origin, ppr.Value)

        ' 1. Thu thập BOM Items cần hiển thị từ Map
        Dim itemsCollectToShow As New Dictionary(Of Point3d, List(Of BOMItem))

        Using trans = db.TransactionManager.StartTransaction()
            If BOMWindowData.TableBOMMap.Count = 0 Then
                ed.WriteMessage(vbLf & "Chưa có dữ liệu bảng thống kê đếm. Vui lòng bấm Thống Kê trước!")
                ' Returning here disposes the transaction uncommitted; nothing has been changed
                ' yet.
                Return
            End If

            If bUseGlobal Then
                For Each kvp In BOMWindowData.TableBOMMap
                    Try
                        Dim tbl As Table = TryCast(trans.GetObject(kvp.Key, OpenMode.ForRead), Table)
                        Dim items = kvp.Value
                        If tbl IsNot Nothing AndAlso items.Count > 0 Then
                            ' In global mode all rays of a table start at the table's insertion
                            ' point.
                            Dim pt As Point3d = tbl.Position
                            ' Two tables at the same position share one key, so their items
                            ' are merged into one new list.
                            If itemsCollectToShow.ContainsKey(pt) Then
                                ' Copying keeps AddRange from growing the list stored in
                                ' TableBOMMap itself.
                                Dim merged As New List(Of BOMItem)(itemsCollectToShow(pt))
                                merged.AddRange(items)
                                itemsCollectToShow(pt) = merged
                            Else
                                itemsCollectToShow.Add(pt, items)
                            End If
                        End If
                    Catch
                    End Try
                Next
            Else
                ' The UCS Z axis is passed to HitTest as the view direction.
                Dim view = ed.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis
                Dim hitFound As Boolean = False

                For Each kvp In BOMWindowData.TableBOMMap
                    Try
                        Dim tbl As Table = TryCast(trans.GetObject(kvp.Key, OpenMode.ForRead), Table)
                        If tbl Is Nothing Then Continue For

                        Dim items = kvp.Value
                        Dim hitRow As Integer = -1
                        Try
                            ' HitTest throws when the point misses the table; the catch leaves
                            ' hitRow at -1, so the next table is tried.
                            hitRow = tbl.HitTest(ptClick, view).Row
                        Catch
                        End Try

                        ' Rows 0 and 1 act as header rows and show the whole table; a data row
                        ' maps to items(row - 2), e.g. clicking row 5 shows items(3); a row past
                        ' the list end falls through to the next table.
                        If hitRow >= 2 Then
                            Dim itemIdx = hitRow - 2
                            If itemIdx < items.Count Then
                                Dim singleItemList As New List(Of BOMItem)
                                singleItemList.Add(items(itemIdx))
                                itemsCollectToShow.Add(ptClick, singleItemList)

                                hitFound = True
                                ' Only the first table hit is used, and its rays start at the
                                ' clicked point.
                                Exit For
                            End If
                        ElseIf hitRow = 0 OrElse hitRow = 1 Then
                            itemsCollectToShow.Add(ptClick, items)
                            hitFound = True
                            Exit For
                        End If
                    Catch
                    End Try
                Next

                ' A click on no table draws nothing.
                If Not hitFound Then
                    ppo = New PromptPointOptions(vbLf & "Hay clik chuot de TAT DEN: ")
                    Return
                End If
            End If

            ' Still empty in global mode when no map entry opens as a Table with items.
            If itemsCollectToShow.Count = 0 Then Return

            ' 2. Tạo Layer
            Dim lt As LayerTable = trans.GetObject(db.LayerTableId, OpenMode.ForRead)
            ' The layer is created once, in red (ACI 1); each line sets its own ColorIndex, so the
            ' layer color does not show on the rays.
            If Not lt.Has("_SXCAD_BOM_LIGHT_") Then
                lt.UpgradeOpen()
                Dim ltr As New LayerTableRecord()
                ltr.Name = "_SXCAD_BOM_LIGHT_"
                ltr.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                lt.Add(ltr)
                trans.AddNewlyCreatedDBObject(ltr, True)
            End If

            ' 3. Vẽ tia chỉ báo theo màu vật tư (COLORED)
            Dim btr As BlockTableRecord = trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim palette As Integer() = {2, 3, 4, 6, 20, 30, 40, 50, 60, 90, 110, 130, 150, 170, 190, 210, 230, 140, 220, 160}
            Dim totalDrawn As Integer = 0
            Dim totalItemsLinked As Integer = 0

            For Each kvp In itemsCollectToShow
                Dim targetPt = kvp.Key ' Điểm gốc của tia

                For Each item In kvp.Value
                    ' Counted per item even when none of its ids yields a ray.
                    totalItemsLinked += 1

                    ' Lấy màu theo tên vật tư
                    Dim prefixCode = If(item.TenVatTu, "Unknown")
                    ' The palette color follows the material name's hash, so all items with the
                    ' same name share a color within one run. For example, hash 47 gives 47 Mod 20
                    ' = 7, which is palette(7) = 40; string hash codes need not match across runs.
                    Dim hashVal As Integer = Math.Abs(prefixCode.GetHashCode())
                    Dim itemColor As Integer = palette(hashVal Mod palette.Length)

                    ' Nối đến các thành phần vật lý của vật tư đó
                    If item.ListIds IsNot Nothing AndAlso item.ListIds.Count > 0 Then
                        For Each id In item.ListIds
                            Try
                                Dim ent As Entity = TryCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                                ' Only live block references get a ray; other entity types and ids
                                ' that fail to open are skipped silently.
                                If ent IsNot Nothing AndAlso Not ent.IsErased AndAlso TypeOf ent Is BlockReference Then
                                    Dim br = CType(ent, BlockReference)

                                    ' Runs from the table position or click point to the block's
                                    ' insertion point.
                                    Dim line As New Line(targetPt, br.Position)
                                    line.Layer = "_SXCAD_BOM_LIGHT_"
                                    line.ColorIndex = itemColor
                                    btr.AppendEntity(line)
                                    trans.AddNewlyCreatedDBObject(line, True)
                                    totalDrawn += 1
                                End If
                            Catch
                            End Try
                        Next
                    End If
                Next
            Next

            ' The totals come from the nested loops: totalDrawn counts rays, totalItemsLinked
            ' counts items, including duplicates when tables were merged.
            ed.WriteMessage(vbLf & $"Đã nối {totalDrawn} tia chỉ báo tới {totalItemsLinked} loại vật tư!")
            trans.Commit()
        End Using
    End Sub

    <CommandMethod("BOM_TATDEN")>
    Public Sub BOM_TATDEN()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor

        Using trans = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = trans.GetObject(db.CurrentSpaceId, OpenMode.ForRead)
            Dim countErased As Integer = 0
            ' Only the current space is scanned, so rays drawn while another space was current are
            ' left in place.
            For Each id As ObjectId In btr
                Try
                    Dim ent As Entity = TryCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    If ent IsNot Nothing Then
                        ' The case-insensitive layer match erases any entity on the layer, not
                        ' only lines drawn by BOM_BATDEN.
                        If Not ent.IsErased AndAlso ent.Layer.Equals("_SXCAD_BOM_LIGHT_", StringComparison.OrdinalIgnoreCase) Then
                            ' The entity was opened ForRead and must be upgraded before Erase.
                            ent.UpgradeOpen()
                            ent.Erase()
                            countErased += 1
                        End If
                    End If
                Catch
                End Try
            Next
            ' The layer itself stays in the drawing, and BOM_BATDEN reuses it.
            trans.Commit()
            ed.WriteMessage(vbLf & $"Đã TẮT (xóa) {countErased} tia chỉ báo!")
        End Using
    End Sub
#End Region

End Module
End Namespace
