' Exports a table read from an AutoCAD drawing, together with the steel profile drawings placed in
' it, into a new Excel workbook through COM interop. Export attaches to a running Excel or starts
' one, switches off screen updating and alerts, and fills sheet 1. It writes horizontal merges,
' then vertical merges, then the remaining single cells. It then adds formulas and resizes columns
' and rows in proportion to the drawing's dimensions. Last, it scales and moves the steel entities
' into the block of cells they occupy and draws them as grouped shapes. RemoveWildcard cleans
' AutoCAD text codes, and AllColumns lists the Excel column letters.
Imports System
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports vallavan.vallaVan.File
Imports System.Text.RegularExpressions
Imports vallavan.vallaVan
Imports vallavan.DrawShapes
Imports vallavan.Exportings
Imports vallavan.Miscellaneous
Imports vallavan.GeometryExtensions
Imports System.Threading


Namespace Tao_Thep
Module Exportings
    ''' <summary>
    ''' COM ProgID used both to find a running Excel instance and to create a new one.
    ''' </summary>
    Private _xlClassId As String = "Excel.Application"

    <System.Runtime.CompilerServices.Extension()>
    Function RemoveWildcard(rstr As String) As String
        ' "%%%" is replaced first, so a literal percent sign is resolved before the two-character
        ' codes are matched; matching ignores case, so "%%c" and "%%C" both give "∅". Example:
        ' "%%C12%%D" becomes "∅12°", and the %%O and %%U toggles are simply dropped.
        rstr = Regex.Replace(rstr, "%%%", "%", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%O", "", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%D", "°", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%P", "±", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%C", "∅", RegexOptions.IgnoreCase)
        rstr = Regex.Replace(rstr, "%%U", "", RegexOptions.IgnoreCase)
        Return rstr
    End Function

    Sub TrySetOrientation(rg As Excel.Range, a As Double)
        Try
        Catch ex As System.Exception
        End Try
    End Sub

#Region "2016 MODE"
    Sub Export(table As List(Of CellInfor), vmergelist As List(Of MergeCellInfor), hmergelist As List(Of MergeCellInfor), rowheights As List(Of Double),
         colwidths As List(Of Double), ss As List(Of SteelProfile))
        Dim pm As New ProgressMeter
        pm.SetLimit(ss.Count * 2 + 3 + table.Count)
        pm.Start("Đang xuất bảng ra Excel...")
        pm.MeterProgress()
        System.Threading.Thread.Sleep(10)

        'initiate new or existing excel
        Dim xlApp As Object = Nothing
        ' Passing True makes this throw when the ProgID is not registered, so a missing Excel
        ' install fails here, before either attach or create is tried.
        Dim xlType As Type = Type.GetTypeFromProgID(_xlClassId, True)

        Try
            ' If getting the active instance throws, the catch below starts a fresh instance
            ' instead, so the export works whether or not Excel is already open.
            xlApp = Marshal2.GetActiveObject(_xlClassId)
        Catch ex As System.Exception
            ' If not already running, start a new instance
            xlApp = Activator.CreateInstance(xlType, True)
        End Try
        If xlApp Is Nothing Then
            System.Windows.Forms.MessageBox.Show("Excel is not properly installed!!")
            Return
        End If
        With xlApp
            ' Screen updating and alerts stay off for the whole export and are switched back on,
            ' with the window made visible, in the Finally block, even if the export fails.
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        Try

            'set excel workbook and worksheet
            Dim xlBook As Excel.Workbook
            Dim xlWS As Excel.Worksheet

            'add excel workbook
            Dim vOpt As Object = Reflection.Missing.Value
            xlBook = xlApp.Workbooks.Add(vOpt)
            xlWS = xlBook.Worksheets(1)

            ' Read from an untouched new sheet before any AutoFit or width change, so this is
            ' Excel's default column width; the row-height formula further down relies on it.
            Dim ColNormalWidth As Double = CDbl(xlWS.Cells(1, 1).ColumnWidth)

            For Each hfp As MergeCellInfor In hmergelist
                Thread.Sleep(1)
                pm.MeterProgress()
                ' Table positions are zero-based and Excel cells are one-based, hence the +1 on
                ' every row and column index.
                With xlWS.Range(xlWS.Cells(hfp.StartRow + 1, hfp.StartColumn + 1), xlWS.Cells(hfp.EndRow + 1, hfp.EndColumn + 1))
                    .Merge()
                    .Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Dim a As Double = 0
                    .Cells(1, 1) = hfp.Contents(table, a)
                    ' The angle returned with the contents is treated as radians and converted to
                    ' degrees for Excel.
                    Dim aa = a * 180 / Math.PI
                    TrySetOrientation(.Cells(1, 1), aa)
                End With
            Next

            For Each vfp As MergeCellInfor In vmergelist
                Thread.Sleep(1)
                pm.MeterProgress()
                ' A vertical merge lying wholly inside any horizontal merge is skipped, so that
                ' area is not merged or written a second time. Example: a horizontal merge over
                ' rows 2–3, columns 0–5 covers a vertical merge over rows 2–3, column 1.
                If Not hmergelist.Any(Function(x) x.StartRow <= vfp.StartRow AndAlso x.StartColumn <= vfp.StartColumn _
                                   AndAlso x.EndRow >= vfp.EndRow AndAlso x.EndColumn >= vfp.EndColumn) Then
                    With xlWS.Range(xlWS.Cells(vfp.StartRow + 1, vfp.StartColumn + 1), xlWS.Cells(vfp.EndRow + 1, vfp.EndColumn + 1))
                        .Merge()
                        .Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .Cells.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Dim a As Double = 0
                        .Cells(1, 1) = vfp.Contents(table, a)
                        Dim aa = a * 180 / Math.PI
                        TrySetOrientation(.Cells(1, 1), aa)
                    End With
                End If
            Next

            ' Only cells not flagged Used are written here, which leaves out cells already handled
            ' as part of a merge.
            For Each c In table.Where(Function(x) Not x.Used)
                Thread.Sleep(1)
                pm.MeterProgress()

                If c.TextList.Any Then
                    ' Texts are sorted by Dist2d to a point at minimum X and maximum Y, the far
                    ' upper left. The first text after sorting supplies the cell's alignment and
                    ' rotation, and all the texts are joined with line feeds after their AutoCAD
                    ' codes are removed.
                    c.TextList = c.TextList.OrderBy(Function(x) x.Center.Dist2d(New Point3d(Double.MinValue, Double.MaxValue, 0))).ToList
                    Dim t = c.TextList.FirstOrDefault

                    Dim a = String.Join(vbLf, c.TextList.Select(Function(x) RemoveWildcard(x.TextString)))
                    xlWS.Cells(c.Rpos + 1, c.Cpos + 1) = a

                    xlWS.Cells(c.Rpos + 1, c.Cpos + 1).VerticalAlignment = t.VAlign
                    xlWS.Cells(c.Rpos + 1, c.Cpos + 1).HorizontalAlignment = t.HAlign
                    Dim aa = t.Rotation * 180 / Math.PI
                    TrySetOrientation(CType(xlWS.Cells(c.Rpos + 1, c.Cpos + 1), Excel.Range), aa)
                End If

            Next

            'Give formulas to cells
            For i = 4 To rowheights.Count
                ' Formulas start at row 4, so the first three rows get none. In column Q, for P=2
                ' and N=3000, the result is CEILING(6, 0.05) = 6. Column R then gives, for M=10
                ' and Q=6, ROUND(π·100/4·7.85/1000·6, 2) = 3.70.
                xlWS.Cells(i, 17).Formula = "=CEILING(P" & i.ToString & "*N" & i.ToString & "/1000, 0.05)"
                xlWS.Cells(i, 18).Formula = "=ROUND(PI()*M" & i.ToString & "*M" & i.ToString & "/4*7.85/1000*Q" & i.ToString & ", 2)"
            Next
            ' The formatted range covers exactly rowheights.Count rows by colwidths.Count columns,
            ' starting at A1.
            Dim xlRange = xlWS.Range(xlWS.Cells(1, 1), xlWS.Cells(rowheights.Count, colwidths.Count))

            xlRange.BorderAll()
            xlRange.Columns.AutoFit()

            ' After AutoFit, this finds the narrowest column b and its zero-based index k. That
            ' column's drawing width dwmax becomes the reference for scaling every other column.
            Dim b = xlRange.Columns(1).ColumnWidth
            Dim k As Integer = 0
            For Each c As Excel.Range In xlRange.Columns
                If c.Cells(1, 1).ColumnWidth < b Then
                    b = c.Cells(1, 1).ColumnWidth
                    k = c.Column - 1

                End If
            Next
            Dim dwmax = colwidths(k)
            b += 2
            For Each c As Excel.Range In xlRange.Columns
                ' Each column gets its drawing width divided by dwmax, times b (the narrowest
                ' AutoFit width plus 2). Example: with dwmax=400 and b=10, a column 1000 units
                ' wide in the drawing gets width 25.
                Dim ratio = colwidths(c.Column - 1) / dwmax
                Dim w = ratio * b
                Try
                    For g = 0 To 2
                        c.Cells(1, 1).ColumnWidth = w
                    Next
                Catch
                End Try
            Next

            Dim minrh = rowheights.Min()

            For Each r As Excel.Range In xlRange.Rows
                ' Row heights use the same drawing-to-sheet scale, converted with the default
                ' column width and 48/64. Example: row 200, dwmax 400, b 10, default width 8.43
                ' gives 0.5·10·8.43·0.75 ≈ 31.6.
                Dim h = rowheights(r.Row - 1) / dwmax * b * ColNormalWidth * 48 / 64

                Try
                    r.Cells(1, 1).RowHeight = h
                Catch ex As System.Exception
                End Try
            Next


            If ss.Count > 0 Then
                Try
                    ' sb collects the combined extents of all steel drawings, which are later
                    ' fitted into the block of cells that holds them.
                    Dim sb As New Extents3d
                    For Each s In ss
                        Thread.Sleep(1)
                        pm.MeterProgress()
                        sb.AddExtents(s.SteelExtents)
                        Dim rngx = xlWS.Range(s.MergeCellInfor.Address)
                        rngx.BorderOutside()
                        rngx.Font.Size = 8
                    Next
                    Dim tblx = ss.Select(Function(x) x.MergeCellInfor).ToList
                    ' The merge ranges of all profiles are reduced to one enclosing block of rows
                    ' and columns; the drawings are fitted into that block.
                    Dim startrow = tblx.Min(Function(x) x.StartRow)
                    Dim startcolumn = tblx.Min(Function(x) x.StartColumn)
                    Dim endrow = tblx.Max(Function(x) x.EndRow)
                    Dim endcolumn = tblx.Max(Function(x) x.EndColumn)

                    Dim xcell1 As Single = 0
                    Dim xcell2 As Single = 0
                    Dim ycell1 As Single = 0
                    Dim ycell2 As Single = 0

                    ' The loops sum Excel row heights and column widths, both in points. (xcell1,
                    ' ycell1) is the block's top-left offset, and (xcell2, ycell2) its
                    ' bottom-right.
                    For r = 0 To startrow - 1
                        ycell2 += xlWS.Rows(r + 1).Cells(1, 1).RowHeight
                    Next
                    For c = 0 To startcolumn - 1
                        xcell1 += xlWS.Columns(c + 1).Cells(1, 1).Width
                    Next

                    xcell2 = xcell1
                    ycell1 = ycell2

                    For r = startrow To endrow
                        ycell2 += xlWS.Rows(r + 1).Cells(1, 1).RowHeight
                    Next

                    For c = startcolumn To endcolumn
                        xcell2 += xlWS.Columns(c + 1).Cells(1, 1).Width
                    Next

                    ' The scale makes the drawings' total height equal to the cell block's height.
                    ' Y is negated in the displacement because sheet coordinates grow downward
                    ' while drawing Y grows upward.
                    Dim factor As Single = CSng(vallavan.Mat_Bang_Dam.GeometryExtensions.Height(sb)) / (ycell2 - ycell1)
                    Dim tf1 = Matrix3d.Scaling(1 / factor, sb.TopLeft)
                    Dim tf2 = Matrix3d.Displacement(sb.TopLeft.GetVectorTo(New Point3d(xcell1, -ycell1, 0)))

                    Dim shapenames As New List(Of String)
                    For Each s In ss
                        Thread.Sleep(1)
                        pm.MeterProgress()
                        Dim names As New List(Of String)
                        For Each ent In s.Entities

                            ' TransformBy changes the entities themselves, so after this the
                            ' profiles' entities are left in sheet coordinates.
                            ent.TransformBy(tf1)
                            ent.TransformBy(tf2)

                            Dim shape = Draw(ent, xlWS, 0, 0, 1, 1.5)
                            If shape IsNot Nothing Then names.Add(shape.Name)

                        Next
                        ' Each profile's shapes are grouped so the profile moves as one shape when
                        ' all profiles are grouped below.
                        If names.Count > 1 Then
                            Dim shape = xlWS.Shapes.Range(names.ToArray).Group()
                            shapenames.Add(shape.Name)
                        ElseIf names.Count = 1 Then
                            shapenames.Add(names.Item(0))
                        End If
                    Next

                    Dim s1 As Microsoft.Office.Interop.Excel.Shape = Nothing
                    Dim s2 As Microsoft.Office.Interop.Excel.Shape = Nothing
                    Dim draw_sections_line As Boolean = True

                    If draw_sections_line Then
                        sb.TransformBy(tf1)
                        sb.TransformBy(tf2)
                        ' Two short lines, 1% of the width long, are drawn at the minimum and
                        ' maximum corners. They make the final group span the whole combined
                        ' extent, so scaling to the block width uses the full drawing size; they
                        ' are deleted once scaling is done.
                        Dim ln As Line = New Line(sb.MinPoint, Coords.Move(sb.MinPoint, 0.01 * vallavan.Mat_Bang_Dam.GeometryExtensions.Width(sb), 0, 0))
                        s1 = Draw(ln, xlWS, 0, 0, 1, 0)
                        If s1 IsNot Nothing Then shapenames.Add(s1.Name)

                        ln = New Line(sb.MaxPoint, Coords.Move(sb.MaxPoint, -0.01 * vallavan.Mat_Bang_Dam.GeometryExtensions.Width(sb), 0, 0))
                        s2 = Draw(ln, xlWS, 0, 0, 1, 0)
                        If s2 IsNot Nothing Then shapenames.Add(s2.Name)
                    End If

                    If shapenames.Count > 0 Then
                        Dim shape As Microsoft.Office.Interop.Excel.Shape
                        If shapenames.Count > 1 Then
                            shape = xlWS.Shapes.Range(shapenames.ToArray()).Group()
                        Else
                            shape = xlWS.Shapes.Item(shapenames.Item(0))
                        End If
                        shape.Line.Style = Microsoft.Office.Core.MsoLineStyle.msoLineSingle
                        shape.Line.ForeColor.RGB = 255
                        ' msoFalse scales relative to the group's current width, so the final
                        ' width equals xcell2 − xcell1.
                        shape.ScaleWidth((xcell2 - xcell1) / shape.Width, Microsoft.Office.Core.MsoTriState.msoFalse)

                        If s1 IsNot Nothing Then
                            Try
                                s1.Line.ForeColor.RGB = 0
                                s1.Delete()
                            Catch
                            End Try
                        End If
                        If s2 IsNot Nothing Then
                            Try
                                s2.Line.ForeColor.RGB = 0
                                s2.Delete()
                            Catch
                            End Try
                        End If
                    End If


                Catch
                End Try

            End If
            pm.Stop()

        Catch ex As System.Exception
        Finally
            Try
                With xlApp
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                    .Visible = True
                End With
            Catch ex As System.Exception
            End Try
        End Try

    End Sub

#Region " Test"
    Function SetExcelColumns() As List(Of String)
        Dim l As New List(Of String)
        ' Builds A–Z then AA–ZZ: 26 + 676 = 702 names, where index 0 is "A" and index 26 is "AA".
        For c As Integer = Asc("A") To Asc("Z")
            l.Add(ChrW(c).ToString())
        Next

        For j As Integer = Asc("A") To Asc("Z")
            For p = Asc("A") To Asc("Z")
                l.Add(ChrW(j).ToString + ChrW(p).ToString)
            Next
        Next

        Return l
    End Function

    ''' <summary>
    ''' Filled once when the module is first used, then shared by every caller.
    ''' </summary>
    Public AllColumns As List(Of String) = SetExcelColumns()
#End Region
#End Region

End Module

End Namespace
