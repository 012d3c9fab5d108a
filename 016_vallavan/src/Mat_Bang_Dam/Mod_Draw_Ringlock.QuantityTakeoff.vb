' Scans a user selection of block references and tallies scaffold, bracing, formwork and purlin
' quantities into a bill of materials. The result can then be placed in the drawing as a table or
' exported to an Excel sheet. The scan command merges counts into a list of BOMItem entries keyed
' by material name and numbers them. It stores the list in BOMWindowData.CurrentParams and shows
' it in a modal window. The table and Excel commands take their rows from that shared list and
' return at once while it is Nothing or empty. The private helpers insert a block, draw a closed
' rectangle and hatch a boundary, each inside a transaction the caller supplies.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock
    ''' <summary>
    ''' Draws only when the block table already holds a definition named bName; otherwise nothing is
    ''' inserted and no error is raised. The reference gets the given rotation, X and Y scales with
    ''' Z fixed at 1, and the caller's transaction must hold btr open for write.
    ''' </summary>
    Private Sub InsertElevBlockR(db As Database, btr As BlockTableRecord, tr As Transaction, x As Double, y As Double, bName As String, rot As Double, sclX As Double, sclY As Double)
        Dim bt0 As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        If bt0.Has(bName) Then
            Dim br As New BlockReference(New Point3d(x, y, 0), bt0(bName))
            br.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_GIAO", 3)
            br.Rotation = rot
            br.ScaleFactors = New Scale3d(sclX, sclY, 1.0)
            btr.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
        End If
    End Sub
    ''' <summary>
    ''' Vertices go (x1,y1), (x2,y1), (x2,y2), (x1,y2), so the corners need not be ordered: (10,0)
    ''' and (0,5) give the same rectangle as (0,0) and (10,5). The returned ObjectId can serve as
    ''' the boundary passed to CreateHatch.
    ''' </summary>
    Private Function DrawRectPl(btr As BlockTableRecord, tr As Transaction, x1 As Double, y1 As Double, x2 As Double, y2 As Double, color As Short, layerName As String) As ObjectId
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(x2, y1), 0, 0, 0)
        pl.AddVertexAt(2, New Point2d(x2, y2), 0, 0, 0)
        pl.AddVertexAt(3, New Point2d(x1, y2), 0, 0, 0)
        pl.Closed = True
        pl.ColorIndex = color
        pl.Layer = ScaffoldHelper.EnsureLayer(layerName, color) ' Tự động tạo đúng nhóm layer mà không để trắng
        btr.AppendEntity(pl)
        tr.AddNewlyCreatedDBObject(pl, True)
        Return pl.ObjectId
    End Function
    ''' <summary>
    ''' The hatch is put into the database before its loop is added, because a loop built from
    ''' ObjectIds needs a database-resident hatch. On an AutoCAD error the hatch already added
    ''' is erased and the error is written to the command line.
    ''' </summary>
    Private Sub CreateHatch(btr As BlockTableRecord, tr As Transaction, bndId As ObjectId, patName As String, scale As Double, color As Short)
        ' Declared outside the Try so the Catch block can still reach and erase a partly built
        ' hatch.
        Dim hat As Hatch = Nothing
        Try
            hat = New Hatch
            btr.AppendEntity(hat)
            tr.AddNewlyCreatedDBObject(hat, True)
            hat.SetDatabaseDefaults()
            hat.SetHatchPattern(HatchPatternType.PreDefined, patName)
            hat.ColorIndex = color
            hat.PatternScale = scale
            hat.PatternAngle = 0
            Dim orgIds As New ObjectIdCollection
            orgIds.Add(bndId)
            hat.AppendLoop(HatchLoopTypes.Default, orgIds)
            ' Computes the fill from the single boundary loop; a boundary that cannot be evaluated
            ' throws here and ends up in the Catch.
            hat.EvaluateHatch(True)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' If the constructor itself failed, hat is Nothing and there is nothing to erase; a
            ' hatch that never reached the database has a null ObjectId.
            If hat IsNot Nothing AndAlso Not hat.ObjectId.IsNull AndAlso Not hat.IsErased Then hat.Erase()
            AcadApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Không tạo được hatch: " & ex.Message)
        End Try
    End Sub

    <CommandMethod("QTO_RINGLOCK_VALLAVAN")>
    Public Sub QTO_Ringlock_VALLAVAN()
        Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim pso As New PromptSelectionOptions() : pso.MessageForAdding = vbLf & "Chọn toàn bộ mặt bằng/mặt cắt cần thống kê Giáo Ringlock/Nêm: "
        Dim psr As PromptSelectionResult = ed.GetSelection(pso)
        If psr.Status <> PromptStatus.OK Then Return

        ' bomList collects merged items, chieuDaiVanKhuon sums cut lengths from VK_MEO_ blocks,
        ' and validVkIds keeps the IDs of those blocks for the merged item built after the scan.
        Dim bomList As New List(Of BOMItem)()
        Dim chieuDaiVanKhuon As Double = 0.0
        Dim validVkIds As New List(Of ObjectId)

        ' Merges by exact material name: the first call creates the item with its unit, and later
        ' calls only add to SoLuong, so a later unit is ignored. Every call records objId, even
        ' with a zero quantity, so one block's ID can appear in several items and zero-count items
        ' still show up.
        Dim addBom = Sub(tenVT As String, sl As Double, dv As String, objId As ObjectId)
                         Dim found As BOMItem = bomList.FirstOrDefault(Function(b) b.TenVatTu = tenVT)
                         If found Is Nothing Then
                             found = New BOMItem() With {.TenVatTu = tenVT, .DonVi = dv, .SoLuong = 0}
                             bomList.Add(found)
                         End If
                         found.SoLuong += sl
                         found.ListIds.Add(objId)
                     End Sub

        Using trClient As Transaction = db.TransactionManager.StartTransaction()
            For Each id As ObjectId In psr.Value.GetObjectIds()
                ' TryCast yields Nothing for non-entities, so the TypeOf test below skips them.
                Dim ent As Entity = TryCast(trClient.GetObject(id, OpenMode.ForRead), Entity)
                If TypeOf ent Is BlockReference Then
                    Dim br As BlockReference = CType(ent, BlockReference)
                    Dim btr As BlockTableRecord = TryCast(trClient.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    ' For dynamic blocks the definition name replaces the anonymous reference
                    ' name. Upper-casing makes every name test below independent of case.
                    Dim bName As String = If(br.IsDynamicBlock AndAlso btr IsNot Nothing, btr.Name, br.Name).ToUpper()
                    ' Parameter XData is tried under four application names in a fixed order, and
                    ' the first one found wins.
                    Dim paramStr As String = ZoneData.ReadParamXData(ent, ZoneData.DamRinglockXDataRegAppName)
                    If paramStr Is Nothing Then paramStr = ZoneData.ReadParamXData(ent, ZoneData.SanRinglockXDataRegAppName)
                    If paramStr Is Nothing Then paramStr = ZoneData.ReadParamXData(ent, ZoneData.DamNemXDataRegAppName)
                    If paramStr Is Nothing Then paramStr = ZoneData.ReadParamXData(ent, ZoneData.SanNemXDataRegAppName)
                    Dim zData As ZoneData = ZoneData.ParseXDataDNA(paramStr)
                    ' Blocks without parsable XData fall back to the zone settings of the open
                    ' settings dialog, or to a default ZoneData when none is open.
                    If zData Is Nothing Then zData = If(MyCommands._CaiDatGiaoWPF?.Zone, New ZoneData())

                    Dim n1 As Integer = zData.N1, n2 As Integer = zData.N2, n3 As Integer = zData.N3, n4 As Integer = zData.N4, n5 As Integer = zData.N5
                    Dim sGN As Integer = zData.SoGiangNgang, sGC As Integer = zData.SoGiangCheo
                    ' Weighted brace count used for Nêm horizontal braces. For example, n1=2,
                    ' n2=1, n3=0, n4=3, n5=1 gives 6+3+0+6+1 = 16 braces per block.
                    Dim tongGiangNem As Integer = n1 * 3 + n2 * 3 + n3 * 2 + n4 * 2 + n5 * 1

                    ' Only the first matching branch counts a block. Each Ringlock support adds
                    ' its n2 to n5 posts plus one U-head and one base jack; n1 is not used for
                    ' Ringlock.
                    If bName.Contains("CHONGRINGMB") Then
                        addBom.Invoke("Giáo Chống Ringlock 2.5m", n2, "Cây", id)
                        addBom.Invoke("Giáo Chống Ringlock 2.0m", n3, "Cây", id)
                        addBom.Invoke("Giáo Chống Ringlock 1.5m", n4, "Cây", id)
                        addBom.Invoke("Giáo Chống Ringlock 1.0m", n5, "Cây", id)
                        addBom.Invoke("Kích U đỉnh (Ringlock)", 1.0, "Cái", id)
                        addBom.Invoke("Chân kích đế (Ringlock)", 1.0, "Cái", id)
                    ElseIf bName.Contains("CHONGNEMMB") OrElse bName.Contains("CS_CHONGNEMMB") Then
                        addBom.Invoke("Giáo Chống Nêm 3.0m", n1, "Cây", id)
                        addBom.Invoke("Giáo Chống Nêm 2.5m", n2, "Cây", id)
                        addBom.Invoke("Giáo Chống Nêm 2.0m", n3, "Cây", id)
                        addBom.Invoke("Giáo Chống Nêm 1.5m", n4, "Cây", id)
                        addBom.Invoke("Giáo Chống Nêm 1.0m", n5, "Cây", id)
                        addBom.Invoke("Kích U đỉnh (Nêm)", 1.0, "Cái", id)
                        addBom.Invoke("Chân kích đế (Nêm)", 1.0, "Cái", id)
                    ElseIf bName.Contains("CHONGCONSOL") OrElse bName.Contains("CONSOLNEM") Then
                        addBom.Invoke("Giáo Consol Nêm", 1.0, "Cái", id)
                    ElseIf bName.Contains("CHONGDAMB") OrElse bName.Contains("SN_CHONG_DA") Then
                        addBom.Invoke("Giáo Chống Đà (Nêm)", 1.0, "Cái", id)
                    ElseIf bName.Contains("RINGGN1200") Then
                        addBom.Invoke("Giằng Ngang Ringlock 1.2m", sGN, "Thanh", id)
                    ElseIf bName.Contains("RINGGN900") OrElse bName.Contains("RINGGN850") Then
                        addBom.Invoke("Giằng Ngang Ringlock 0.9m", sGN, "Thanh", id)
                    ElseIf bName.Contains("RINGGN600") OrElse bName.Contains("RINGGN550") Then
                        addBom.Invoke("Giằng Ngang Ringlock 0.6m", sGN, "Thanh", id)
                    ElseIf bName.Contains("RINGGC1200") Then
                        addBom.Invoke("Giằng Chéo Ringlock 1.2m", sGC, "Thanh", id)
                    ElseIf bName.Contains("RINGGC900") OrElse bName.Contains("RINGGC850") Then
                        addBom.Invoke("Giằng Chéo Ringlock 0.9m", sGC, "Thanh", id)
                    ElseIf bName.Contains("RINGGC600") OrElse bName.Contains("RINGGC550") Then
                        addBom.Invoke("Giằng Chéo Ringlock 0.6m", sGC, "Thanh", id)
                    ElseIf bName.Contains("NEMGN") Then
                        Dim lenStr As String = ""
                        Dim cleanBName = bName.Replace(" ", "")
                        If cleanBName.Contains("MBGIAONEMGN") Then
                            lenStr = cleanBName.Substring(cleanBName.IndexOf("MBGIAONEMGN") + 11)
                        ElseIf cleanBName.Contains("MCGIAONEMGN") Then
                            lenStr = cleanBName.Substring(cleanBName.IndexOf("MCGIAONEMGN") + 11)
                        Else
                            lenStr = cleanBName.Substring(cleanBName.IndexOf("NEMGN") + 5)
                        End If

                        Dim lenVal As Double
                        If Double.TryParse(lenStr, lenVal) Then
                            ' Values under 100 are scaled by 100, so "12" becomes 1200 and is
                            ' grouped with "1200"; the key then reads 1200/1000 → "1.2m".
                            If lenVal < 100 Then lenVal = lenVal * 100.0
                            Dim lenKey As String = (lenVal / 1000.0).ToString("0.0") & "m"
                            ' Each block adds tongGiangNem braces under the length key, e.g.
                            ' "1500" adds 16 bars to "Giằng Ngang Nêm 1.5m" for the example above.
                            addBom.Invoke("Giằng Ngang Nêm " & lenKey, tongGiangNem, "Thanh", id)
                        End If
                    ElseIf bName.StartsWith("VK_MEO_") Then
                        Dim parts As String() = bName.Split("_"c)
                        If parts.Length >= 4 Then
                            Dim lenCut As Double
                            If Double.TryParse(parts(3), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, lenCut) Then
                                chieuDaiVanKhuon += lenCut
                                validVkIds.Add(id)
                            End If
                        End If
                    ElseIf bName.StartsWith("VK_") Then
                        ' Removes "VK_" and a trailing "_digits", so "VK_P1200_3" is counted as
                        ' "Ván khuôn P1200", one panel per block.
                        addBom.Invoke("Ván khuôn " & System.Text.RegularExpressions.Regex.Replace(bName.Replace("VK_", ""), "_\d+$", ""), 1.0, "Tấm", id)
                    ElseIf bName.Contains("DACHINH") OrElse bName.Contains("DAPHU") OrElse bName.Contains("H50X") OrElse bName.Contains("XGC-") OrElse bName.Contains("XGP-") Then
                        ' The full upper-cased block name is kept, so each distinct purlin block
                        ' name becomes its own item.
                        addBom.Invoke("Xà Gồ " & bName, 1.0, "Cây", id)
                    End If
                End If
            Next
            ' Nothing was opened for write, so committing only ends the read transaction.
            trClient.Commit()
        End Using

        ' The summed cut lengths form one item, rounded to two decimals and given the unit m2. It
        ' is merged into an existing item of the same name when one exists.
        If chieuDaiVanKhuon > 0 Then
            Dim vkItem = bomList.FirstOrDefault(Function(x) x.TenVatTu = "Ván khuôn Cắt Méo")
            If vkItem IsNot Nothing Then
                vkItem.SoLuong += Math.Round(chieuDaiVanKhuon, 2)
                vkItem.ListIds.AddRange(validVkIds)
            Else
                Dim newVkItem As New BOMItem() With {.TenVatTu = "Ván khuôn Cắt Méo", .DonVi = "m2", .SoLuong = Math.Round(chieuDaiVanKhuon, 2)}
                newVkItem.ListIds.AddRange(validVkIds) : bomList.Add(newVkItem)
            End If
        End If

        ' Serial numbers start at 1 and follow list order, which is the order in which each
        ' material was first met in the selection.
        For i As Integer = 1 To bomList.Count
            bomList(i - 1).STT = i
        Next
        If bomList.Count > 0 Then
            ' Stored before the window opens so the table and Excel commands can read the same
            ' list.
            BOMWindowData.CurrentParams = bomList
            Dim bomWin As New GiaoRinglockBOM_WPF(bomList)
            AcadApp.ShowModalWindow(bomWin)
        Else
            ed.WriteMessage(vbLf & "Không quét được đối tượng Giáo Ringlock/Nêm nào!")
        End If
    End Sub

    <CommandMethod("QTO_RINGLOCK_CAD")>
    Public Sub QTO_Ringlock_CAD()
        If BOMWindowData.CurrentParams Is Nothing OrElse BOMWindowData.CurrentParams.Count = 0 Then Return
        Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim pPtOpt As New PromptPointOptions(vbLf & "Chá»" & ChrW(&H8D) & "n Ä‘iá»ƒm chÃ¨n báº£ng thá»‘ng kÃª BOM GiÃ¡o Ringlock:")
        Dim pPtRes As PromptPointResult = ed.GetPoint(pPtOpt)
        If pPtRes.Status <> PromptStatus.OK Then Return
        ' Text height and style come from mdl_Chung after the drawing scale has been set up.
        mdl_Chung.SetupDrawingScale()
        Dim txtHeight As Double = mdl_Chung.GetTextHeight() : Dim txtStyleId As ObjectId = mdl_Chung.GetTextStyleId()

        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim currSpace = CType(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim bomTable As New Table()
            bomTable.TableStyle = db.Tablestyle : bomTable.Position = pPtRes.Value

            ' Row 0 is the title and row 1 the column headers, so data starts at row 2. Seven
            ' items give nine rows.
            Dim rowCount = BOMWindowData.CurrentParams.Count + 2 : bomTable.SetSize(rowCount, 5)
            bomTable.SetRowHeight(txtHeight * 3.5)

            ' Column widths are fixed drawing units that total 9300, independent of the text
            ' height.
            bomTable.SetColumnWidth(0, 800) : bomTable.SetColumnWidth(1, 3500) : bomTable.SetColumnWidth(2, 1000) : bomTable.SetColumnWidth(3, 1500) : bomTable.SetColumnWidth(4, 2500)
            ' The title goes in the first cell of row 0, and row 1 gets the five headers matching
            ' the columns filled below.
            bomTable.Cells(0, 0).TextString = "THá»" & ChrW(&H90) & "NG KÃŠ KHá»" & ChrW(&H90) & "I LÆ¯á»¢NG GIÃ" & ChrW(&H81) & "O" : bomTable.Cells(1, 0).TextString = "STT" : bomTable.Cells(1, 1).TextString = "TÃŠN Váº¬T TÆ¯"
            bomTable.Cells(1, 2).TextString = "Ä" & ChrW(&H90) & "Æ" & ChrW(&HA0) & "N Vá»Š" : bomTable.Cells(1, 3).TextString = "KHá»" & ChrW(&H90) & "I LÆ¯á»¢NG" : bomTable.Cells(1, 4).TextString = "GHI CHÃš"

            Dim row As Integer = 2
            For Each item In BOMWindowData.CurrentParams
                bomTable.Cells(row, 0).TextString = item.STT.ToString() : bomTable.Cells(row, 1).TextString = If(item.TenVatTu, "") : bomTable.Cells(row, 2).TextString = If(item.DonVi, "")
                ' Up to two decimals are shown, so a cut length of 12.35 appears as 12.35.
                bomTable.Cells(row, 3).TextString = item.SoLuong.ToString("#,##0.##") : bomTable.Cells(row, 4).TextString = If(item.GhiChu, "") : row += 1
            Next
            ' Every cell gets the text height. Data-row names are left-aligned and all other cells
            ' centered, and the text style is set only when one was found. A failure on one cell
            ' is swallowed so the rest of the table is still formatted.
            For r As Integer = 0 To rowCount - 1
                For c As Integer = 0 To 4
                    Try
                        bomTable.Cells(r, c).TextHeight = txtHeight : If r >= 2 AndAlso c = 1 Then bomTable.Cells(r, c).Alignment = CellAlignment.MiddleLeft Else bomTable.Cells(r, c).Alignment = CellAlignment.MiddleCenter
                        If txtStyleId <> ObjectId.Null Then bomTable.Cells(r, c).TextStyleId = txtStyleId
                    Catch
                    End Try
                Next
            Next : bomTable.GenerateLayout() : currSpace.AppendEntity(bomTable) : trans.AddNewlyCreatedDBObject(bomTable, True)
            ' Maps the new table's ID to a new list holding the same BOMItem objects. Replacing
            ' CurrentParams later does not change this table's entry, but edits to the shared
            ' items would.
            BOMWindowData.TableBOMMap(bomTable.ObjectId) = BOMWindowData.CurrentParams.ToList()
            trans.Commit()
        End Using
    End Sub

    <CommandMethod("QTO_RINGLOCK_EXCEL")>
    Public Sub QTO_Ringlock_EXCEL()
        If BOMWindowData.CurrentParams Is Nothing OrElse BOMWindowData.CurrentParams.Count = 0 Then Return

        Try
            ' Excel is reached through late-bound COM. If Excel is not registered, CreateObject
            ' throws and the Catch below reports it.
            Dim xlApp = CreateObject("Excel.Application")
            If xlApp Is Nothing Then AcadApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Không thể khởi tạo Excel. Vui lòng kiểm tra MS Office.") : Return

            ' Excel is made visible before filling, and the new workbook is left open and unsaved
            ' for the user.
            xlApp.Visible = True : Dim xlWb = xlApp.Workbooks.Add() : Dim xlSh = xlWb.Sheets(1)
            xlSh.Cells(1, 1).Value = "STT"
            xlSh.Cells(1, 2).Value = "TÊN " & "V" & "ẬT " & "TƯ"
            xlSh.Cells(1, 3).Value = "ĐƠN VỊ"
            xlSh.Cells(1, 4).Value = "KHỐI LƯỢNG"
            xlSh.Cells(1, 5).Value = "GHI CHÚ"

            ' The header row is bolded and centered (-4108 is Excel's centered horizontal
            ' alignment).
            Dim tR = xlSh.Range("A1", "E1") : tR.Font.Bold = True : tR.HorizontalAlignment = -4108
            Dim row As Integer = 2
            For Each item In BOMWindowData.CurrentParams
                ' Raw values are written, so SoLuong stays numeric in Excel instead of the
                ' formatted text used in the drawing table.
                xlSh.Cells(row, 1).Value = item.STT
                xlSh.Cells(row, 2).Value = item.TenVatTu
                xlSh.Cells(row, 3).Value = item.DonVi
                xlSh.Cells(row, 4).Value = item.SoLuong
                xlSh.Cells(row, 5).Value = item.GhiChu
                row += 1
            Next

            ' row has passed the last data row, so row - 1 closes the range; five items give
            ' A1:E6. It gets continuous borders and auto-fitted columns.
            Dim usedR = xlSh.Range("A1", "E" & (row - 1).ToString()) : usedR.Borders.LineStyle = 1 : usedR.Columns.AutoFit()
        Catch ex As System.Exception
            AcadApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Lỗi xuất Excel: " & ex.Message)
        End Try
    End Sub
End Module
End Namespace
