' Inserts elevation blocks and exposes two AutoCAD commands that draw a section panel, either
' directly or through a wrapper that blanks the shared _GiaoNemWPF field during the call.
' NestingEngine packs rectangular panels onto fixed-size sheets. Pack drops panels that cannot fit
' at all, sorts the rest by area, and fills one MaxRectsBin per sheet until every panel is placed
' or a sheet takes none. Results are written back onto each PanelItem, and leftovers are collected
' in the shared UnplaceablePanels list.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Wedge

    ' Switch between the new drawing method (True) and the old one (False)

    Private Sub InsertElevBlock(db As Database, btr As BlockTableRecord, tr As Transaction,
                                x As Double, y As Double, bName As String, rot As Double, sclX As Double, sclY As Double)
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        ' A missing block definition is skipped silently, so the caller gets no reference and no
        ' error.
        If Not bt.Has(bName) Then Return
        Dim br As New BlockReference(New Point3d(x, y, 0), bt(bName))
        br.Rotation = rot
        br.ScaleFactors = New Scale3d(sclX, sclY, 1)
        br.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_GIAO", 3)
        ' The reference is appended to the owner record before AddNewlyCreatedDBObject registers
        ' it with the transaction.
        btr.AppendEntity(br)
        tr.AddNewlyCreatedDBObject(br, True)
    End Sub

    ' --- Wrappers for comparing the old and new methods ---
    Private Sub DrawElevationPanel_Old(is_dam As Boolean)
        Dim tempOld = MyCommands._GiaoNemWPF
        ' The Finally block restores the saved value even if DrawElevationPanel throws, so the
        ' blanking never outlives this call.
        MyCommands._GiaoNemWPF = Nothing ' Temporarily hide
        Try
            DrawElevationPanel(is_dam)
        Finally
            MyCommands._GiaoNemWPF = tempOld ' Restore as before
        End Try
    End Sub

    <CommandMethod("MCSAN_SXCAD")>
    Public Sub VeMatCatSan_Nem()
        ' Both commands differ only in the Boolean passed on; CachMoi picks the direct call or the
        ' _Old wrapper.
        If CachMoi Then
            DrawElevationPanel(False)
        Else
            DrawElevationPanel_Old(False)
        End If
    End Sub

    <CommandMethod("MCDAM_SXCAD")>
    Public Sub VeMatCatDam_Nem()
        If CachMoi Then
            DrawElevationPanel(True)
        Else
            DrawElevationPanel_Old(True)
        End If
    End Sub


End Module

End Namespace

Namespace Mat_Bang_Dam
Public Class NestingEngine

    Public Class PanelItem
        Public Property Id As Integer
        Public Property Width As Double       ' Kích thước Rộng
        Public Property Height As Double      ' Kích thước Cao
        Public Property Label As String       ' Mã panel (vd: "3", "MEO")
        Public Property IsMeo As Boolean      ' Đánh dấu đây là mảnh Mèo (không bào MEP)
        Public Property SourceHandle As Long  ' Handle của thực thể DXF gốc

        ' Chi tiết hình Mèo (các đỉnh đa giác so với gốc 0,0) để vẽ lại sau khi nesting
        Public Property MeoVertices As List(Of Double())

        ' Kết quả xếp lệnh
        Public Property IsPlaced As Boolean
        Public Property PlacedX As Double     ' Vị trí góc dưới trái X
        Public Property PlacedY As Double     ' Vị trí góc dưới trái Y
        ''' <summary>
        ''' Pack sets PlacedW and PlacedH to the size in the placed orientation with kerf removed.
        ''' </summary>
        Public Property PlacedW As Double     ' Rộng (có thể > Width nếu xoay)
        Public Property PlacedH As Double     ' Cao
        Public Property SheetIndex As Integer  ' Sheet số mấy
        Public Property WasFlipped As Boolean = False ' Đã xoay 90 độ?
    End Class

    Public Class SheetResult
        Public Property Index As Integer
        Public Property SheetW As Double
        ''' <summary>
        ''' SheetW and SheetH hold the nominal sheet size, without the kerf margin used while
        ''' packing.
        ''' </summary>
        Public Property SheetH As Double
        Public Property Panels As New List(Of PanelItem)
    End Class

    ''' <summary>
    ''' Cleared at the start of each Pack, so it holds only the last call's rejects: panels too
    ''' large in every allowed orientation, plus those no fresh sheet could take.
    ''' </summary>
    Public Shared UnplaceablePanels As New List(Of PanelItem)

    Public Shared Function Pack(panels As List(Of PanelItem), sheetW As Double, sheetH As Double, kerf As Double, allowFlip As Boolean, allowRotate As Boolean) As List(Of SheetResult)
        Dim sheets As New List(Of SheetResult)
        UnplaceablePanels.Clear()

        Dim actualAllowRotate = allowRotate

        ' Filter out panels impossible to fit in bin
        Dim validPanels As New List(Of PanelItem)
        For Each p In panels
            ' The 0.01 tolerance lets panels equal to the sheet size pass despite rounding; the
            ' swapped test runs only when rotation is allowed.
            Dim fit = p.Width <= sheetW + 0.01 AndAlso p.Height <= sheetH + 0.01
            If actualAllowRotate Then fit = fit OrElse (p.Height <= sheetW + 0.01 AndAlso p.Width <= sheetH + 0.01)

            If fit Then
                validPanels.Add(p)
            Else
                UnplaceablePanels.Add(p)
            End If
        Next

        ' Largest area goes first, while sheets are emptiest; the unplaced list keeps this order
        ' for later sheets.
        Dim sorted = validPanels.OrderByDescending(Function(p) p.Width * p.Height).ToList()

        Dim sheetIndex As Integer = 0
        Dim remaining = New List(Of PanelItem)(sorted)

        While remaining.Count > 0
            ' Bin and panels are both enlarged by kerf so neighbours stay one kerf apart yet can
            ' reach the far edge: on a 2440 sheet with kerf 4, two 1218 panels need 1222 + 1222 =
            ' 2444, exactly the bin width.
            Dim bin As New MaxRectsBin(sheetW + kerf, sheetH + kerf)
            Dim sheet As New SheetResult With {.Index = sheetIndex, .SheetW = sheetW, .SheetH = sheetH}
            Dim unplaced As New List(Of PanelItem)

            For Each panel In remaining
                Dim pw As Double = panel.Width + kerf
                Dim ph As Double = panel.Height + kerf

                Dim rectNode = bin.Insert(pw, ph, actualAllowRotate)

                If rectNode IsNot Nothing Then
                    panel.IsPlaced = True
                    panel.PlacedX = rectNode.X
                    panel.PlacedY = rectNode.Y
                    ' After a rotation, W and H are swapped relative to Width and Height.
                    panel.PlacedW = rectNode.W - kerf
                    panel.PlacedH = rectNode.H - kerf
                    panel.SheetIndex = sheetIndex
                    ' Flipping is inferred from a width change, so a rotated square panel is
                    ' recorded as not flipped.
                    panel.WasFlipped = Math.Abs(panel.PlacedW - panel.Width) > 0.1
                    sheet.Panels.Add(panel)
                Else
                    unplaced.Add(panel)
                End If
            Next

            ' A fresh sheet that accepts nothing would repeat forever, so the remaining panels
            ' become unplaceable and packing stops.
            If sheet.Panels.Count = 0 Then
                UnplaceablePanels.AddRange(unplaced)
                Exit While
            End If

            sheets.Add(sheet)
            remaining = unplaced
            sheetIndex += 1
        End While

        Return sheets
    End Function

    ''' <summary>
    ''' Tracks one sheet's free space as a list of possibly overlapping maximal free rectangles,
    ''' starting with the whole bin.
    ''' </summary>
    Private Class MaxRectsBin
        Public FreeRects As New List(Of RectF)
        Public BinW As Double
        Public BinH As Double

        Public Sub New(w As Double, h As Double)
            BinW = w
            BinH = h
            FreeRects.Add(New RectF(0, 0, w, h))
        End Sub

        Public Function Insert(pw As Double, ph As Double, allowRotate As Boolean) As RectF
            Dim bestShortSide As Double = Double.MaxValue
            Dim bestLongSide As Double = Double.MaxValue
            Dim bestNode As RectF = Nothing

            ' Each fitting free rectangle is scored by leftover height, then leftover width, and
            ' the panel goes at the lowest scorer's lower-left corner. For free rectangles 100x50
            ' and 60x80 and a 40x45 panel, leftover heights are 5 and 35, so the first wins.
            For Each fr In FreeRects
                If pw <= fr.W + 0.01 AndAlso ph <= fr.H + 0.01 Then
                    Dim ss = fr.H - ph
                    Dim ls = fr.W - pw
                    If ss < bestShortSide OrElse (ss = bestShortSide AndAlso ls < bestLongSide) Then
                        bestNode = New RectF(fr.X, fr.Y, pw, ph)
                        bestShortSide = ss
                        bestLongSide = ls
                    End If
                End If

                ' The rotated orientation competes on the same scores and wins only when strictly
                ' better.
                If allowRotate Then
                    If ph <= fr.W + 0.01 AndAlso pw <= fr.H + 0.01 Then
                        Dim ss = fr.H - pw
                        Dim ls = fr.W - ph
                        If ss < bestShortSide OrElse (ss = bestShortSide AndAlso ls < bestLongSide) Then
                            bestNode = New RectF(fr.X, fr.Y, ph, pw)
                            bestShortSide = ss
                            bestLongSide = ls
                        End If
                    End If
                End If
            Next

            ' A failed insert leaves the free list untouched.
            If bestNode Is Nothing Then Return Nothing

            SplitFreeRects(bestNode)
            PruneFreeRects()

            Return bestNode
        End Function

        Private Sub SplitFreeRects(placed As RectF)
            Dim newRects As New List(Of RectF)
            Dim i As Integer = 0
            ' i is not advanced after RemoveAt because the next rectangle shifts into slot i.
            While i < FreeRects.Count
                Dim fr = FreeRects(i)
                If Not Overlaps(fr, placed) Then
                    i += 1
                    Continue While
                End If

                ' Each overlapped free rectangle becomes up to four strips left, right, below and
                ' above the placement, which may overlap one another. For free 0,0,100,100 and
                ' placed 0,0,40,30, only 40,0,60,100 and 0,30,100,70 are made.
                If placed.X > fr.X Then newRects.Add(New RectF(fr.X, fr.Y, placed.X - fr.X, fr.H))
                If placed.X + placed.W < fr.X + fr.W Then newRects.Add(New RectF(placed.X + placed.W, fr.Y, fr.X + fr.W - (placed.X + placed.W), fr.H))
                If placed.Y > fr.Y Then newRects.Add(New RectF(fr.X, fr.Y, fr.W, placed.Y - fr.Y))
                If placed.Y + placed.H < fr.Y + fr.H Then newRects.Add(New RectF(fr.X, placed.Y + placed.H, fr.W, fr.Y + fr.H - (placed.Y + placed.H)))

                FreeRects.RemoveAt(i)
            End While
            ' Strips are added after the loop so they are not split against the same placement
            ' again.
            FreeRects.AddRange(newRects)
        End Sub

        ''' <summary>
        ''' Removes every free rectangle lying inside another, so redundant strips from splitting do
        ''' not pile up.
        ''' </summary>
        Private Sub PruneFreeRects()
            Dim i As Integer = 0
            While i < FreeRects.Count
                Dim j = i + 1
                While j < FreeRects.Count
                    ' After removing i, the decrement cancels the later increment so the rectangle
                    ' now in slot i is checked next; of two identical rectangles only one
                    ' survives. After removing j, j stays put for the same reason.
                    If Contains(FreeRects(j), FreeRects(i)) Then
                        FreeRects.RemoveAt(i)
                        i -= 1
                        Exit While
                    End If
                    If Contains(FreeRects(i), FreeRects(j)) Then
                        FreeRects.RemoveAt(j)
                        Continue While
                    End If
                    j += 1
                End While
                i += 1
            End While
        End Sub

        Private Shared Function Overlaps(a As RectF, b As RectF) As Boolean
            ' Strict comparisons mean rectangles sharing only an edge do not overlap, so free
            ' space bordering a placed panel is not split.
            Return a.X < b.X + b.W AndAlso a.X + a.W > b.X AndAlso a.Y < b.Y + b.H AndAlso a.Y + a.H > b.Y
        End Function

        Private Shared Function Contains(outer As RectF, inner As RectF) As Boolean
            ' Only the far edges get the 0.01 tolerance; the near edges must lie exactly inside.
            Return inner.X >= outer.X AndAlso inner.Y >= outer.Y AndAlso
                   inner.X + inner.W <= outer.X + outer.W + 0.01 AndAlso
                   inner.Y + inner.H <= outer.Y + outer.H + 0.01
        End Function
    End Class

    Private Class RectF
        Public X As Double, Y As Double, W As Double, H As Double
        Public Sub New(newX As Double, newY As Double, newW As Double, newH As Double)
            Me.X = newX : Me.Y = newY : Me.W = newW : Me.H = newH
        End Sub
    End Class
End Class
End Namespace
