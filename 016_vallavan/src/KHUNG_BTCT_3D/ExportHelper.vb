' Produces AutoCAD plan drawings of one story: a column layout and a beam-and-slab layout, each
' with a centred title underneath. Each export gets a dimension style first, then opens one
' transaction on the current space. Inside it, the grid axes are drawn, then the story's members,
' then the title, and the transaction is committed. All sizes scale from the scale factor `sc`
' through `GetTextH` and `GetSF`. After the beam export commits, it trims the extension lines and
' dimensions the beam drawing collected.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace KHUNG_BTCT_3D
Module ExportHelper
    ' ── Helper: text height & SF ──
    Public Function GetTextH(sc As Double) As Double
        ' Text height grows linearly with scale; for example, sc = 100 gives 250.
        Return sc * 2.5
    End Function
    Public Function GetSF(sc As Double) As Double
        ' Every spacing helper below is a base length times this factor, so they all scale
        ' together; for example, sc = 100 gives 250 / 300 ≈ 0.8333.
        Return GetTextH(sc) / 300.0
    End Function
    Public Function GetCdThem(sc As Double) As Double
        Return 700.0 * GetSF(sc)
    End Function
    Public Function GetKcT(sc As Double) As Double
        ' With sc = 100 this is about 833.3.
        Return 1000.0 * GetSF(sc)
    End Function
    Public Function GetKcK(sc As Double) As Double
        Return 1800.0 * GetSF(sc)
    End Function
    Public Function GetKc12(sc As Double) As Double
        ' With sc = 100 this is about 2166.7.
        Return 2600.0 * GetSF(sc)
    End Function

    ' ── Helper: DimStyle name ──
    Public Function GetDimStyleName(sc As Double) As String
        ' The name ends with the rounded text height, so each scale gets its own style; for
        ' example, sc = 100 gives the prefix followed by "250".
        Return mdl_setup_sxcad.SYS_DIMSTYLE_SXC & CInt(GetTextH(sc)).ToString()
    End Function
    Public Sub EnsureDimStyle(sc As Double)
        mdl_Add_Dim_cao_chu.Create_Dim_Style_SSETUP_MBKC(GetDimStyleName(sc), CInt(GetTextH(sc)), 1)
    End Sub
    Public Function GetDimStyleId(db As Database, sc As Double) As ObjectId
        ' If the named style cannot be found, the database's current dimension style is used, so
        ' callers always receive a usable id.
        Dim id As ObjectId = vallavan.Tbls.Search(db, GetDimStyleName(sc), vallavan.Tbls.TBType.DimStyle)
        If id = ObjectId.Null Then id = db.Dimstyle
        Return id
    End Function

    ' ── Helper: model coord → AutoCAD ──
    Public Function ToAcad(mx As Double, my As Double, origin As Point3d) As Point3d
        Return New Point3d(origin.X + mx, origin.Y + my, 0)
    End Function

    ' ── Helper: swap toạ độ thẳng ĐỨNG thành toạ độ NẰM NGANG ──
    Public Function ToAcadObl(mx As Double, my As Double, origin As Point3d) As Point3d
        ' Model X and Y are swapped, so model Y runs along drawing X and model X along drawing Y.
        Return New Point3d(origin.X + my, origin.Y + mx, 0)
    End Function

    ' ── Helper: find the story below ──
    Public Function GetBelowStory(grid As GridSystem, selectedStory As GridAxis) As GridAxis
        ' If the story is the lowest one (index 0), or is not in the list (index -1), the story
        ' itself is returned.
        Dim idx As Integer = grid.AxesZ.IndexOf(selectedStory)
        Return If(idx > 0, grid.AxesZ(idx - 1), selectedStory)
    End Function

    Public Sub ExportAll(grid As GridSystem, members As MemberCollection, slabs As SlabCellCollection, story As GridAxis, origin As Point3d, sc As Double, db As Database)
        EnsureDimStyle(sc)
        Dim styleId As ObjectId = GetDimStyleId(db, sc)

        Dim belowStory As GridAxis = GetBelowStory(grid, story)

        ' These lists are filled by the beam drawing and read only after the transaction has been
        ' committed.
        Dim lstMoRongObjId As New List(Of ObjectId)
        Dim lstMoRongDimId As New List(Of ObjectId)

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ExportGridLinesModule.DrawGridAxes(grid, origin, sc, tr, btr, db)

            ' ── 1. Dầm Dọc & Ngang ──
            ExportBeamsModule.DrawBeams(story.Id, members, grid, origin, sc, styleId, tr, btr, lstMoRongObjId, lstMoRongDimId)

            ' ── 2. Ô Mở Thủng ──
            ExportSlabHolesModule.DrawSlabHoles(story.Id, slabs, members, grid, origin, tr, btr)

            ' ── 3. Ô Mở Lỗ Thấp (Cross out) ──
            ExportSlabHolesModule.DrawSlabLows(story.Id, slabs, members, grid, origin, tr, btr)

            ' ── 4. Title (bottom of drawing) ──
            DrawTitle("%%UMẶT BẰNG KẾT CẤU DẦM SÀN TẦNG " & story.Name.ToUpper(), grid, origin, sc, tr, btr)

            tr.Commit()
        End Using

        ' Trim Ct mở rộng lại dim và line
        If lstMoRongObjId.Count > 0 OrElse lstMoRongDimId.Count > 0 Then
            Dim listTrimTotal As New List(Of ObjectId)
            listTrimTotal.AddRange(lstMoRongObjId)
            listTrimTotal.AddRange(lstMoRongDimId)

            Dim listObjColl As ObjectIdCollection = vallavan.Mat_Bang_Dam.UTCrossing.UT_CrossingTrim(listTrimTotal)
            If listObjColl.Count > 0 Then
                vallavan.Mat_Bang_Dam.FCExtends.FCIDS(listObjColl, False)
            End If
        End If
    End Sub

    ' ── TITLE TEXT ──
    Private Sub DrawTitle(title As String, grid As GridSystem, origin As Point3d, sc As Double, tr As Transaction, btr As BlockTableRecord)
        ' With no X or Y axes there is no extent to centre on, so no title is drawn.
        If grid.AxesX.Count = 0 OrElse grid.AxesY.Count = 0 Then Return
        Dim maxY As Double = grid.AxesY.Last().Coordinate
        Dim tH As Double = GetTextH(sc) * 1.5
        Dim Kc12 As Double = GetKc12(sc)
        Dim KcT As Double = GetKcT(sc)
        ' The centre is taken from the Y-axis extent, which matches `ToAcadObl` placing model Y
        ' along drawing X.
        Dim cx As Double = origin.X + maxY / 2.0
        ' The title sits below the origin by two spacings plus 1.5 text heights; with sc = 100
        ' that is 2166.7 + 833.3 + 562.5 = 3562.5.
        Dim ty As Double = origin.Y - Kc12 - KcT - tH * 1.5

        Dim txt As New DBText
        txt.SetDatabaseDefaults()
        ' The leading "%%U" is the AutoCAD control code that underlines the text.
        txt.TextString = title
        txt.Height = tH
        txt.HorizontalMode = TextHorizontalMode.TextCenter
        txt.VerticalMode = TextVerticalMode.TextVerticalMid
        ' For centred justification AutoCAD positions the text by `AlignmentPoint`; `Position` is
        ' set to the same point as well.
        txt.AlignmentPoint = New Point3d(cx, ty, 0)
        txt.Position = New Point3d(cx, ty, 0)
        vallavan.Tbls.SetLayer(txt, mdl_setup_sxcad.LA_TEXT())
        btr.AppendEntity(txt)
        tr.AddNewlyCreatedDBObject(txt, True)
    End Sub

    '--- Calculate Drawing Step in X direction based on Grid bounds ---
    Friend Function ComputePlanStepX(grid As GridSystem, sc As Double) As Double
        Dim retractDim As Double = 0.0
        If grid.GridLines.Count > 0 Then
            For Each line As GridLine In grid.GridLines
                ' This takes the largest Y endpoint of any grid line. Because the running value
                ' starts at 0, negative extents count as 0.
                retractDim = Math.Max(retractDim, Math.Max(line.Y1, line.Y2))
            Next
            If grid.AxesY.Count > 0 Then retractDim = Math.Max(retractDim, grid.AxesY.Last().Coordinate)
        Else
            If grid.AxesY.Count > 0 Then retractDim = grid.AxesY.Last().Coordinate
        End If

        ' Padding is 160 × sc, for example 16000 at sc = 100. With no grid lines and no Y axes the
        ' step is the padding alone.
        Dim padding As Double = 16000.0 * sc / 100.0
        Return retractDim + padding
    End Function

    Public Sub ExportColumnsOnly(grid As GridSystem, members As MemberCollection, story As GridAxis, origin As Point3d, sc As Double, db As Database, Optional colToDamBot As Boolean = False, Optional drawDim As Boolean = True)
        EnsureDimStyle(sc)
        Dim styleId As ObjectId = GetDimStyleId(db, sc)

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Call ExportGridLinesModule.DrawGridAxes(grid, origin, sc, tr, btr, db)
            ' `colToDamBot` and `drawDim` are passed through unchanged to the column drawing.
            ExportColumnsModule.DrawColumns(story.Id, members, grid, origin, sc, styleId, tr, btr, colToDamBot, drawDim)
            ' Draw Title under drawing
            DrawTitle("%%UMẶT BẰNG BỐ TRÍ CỘT TẦNG " & story.Name.ToUpper(), grid, origin, sc, tr, btr)
            tr.Commit()
        End Using
    End Sub

End Module
End Namespace
