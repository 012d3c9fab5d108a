Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Namespace KHUNG_BTCT_3D
    ''' <summary>
    ''' The frame's pile caps for the pile-cap program: as the lines of its project file (what
    ''' molFile2.File_Open_Ex reads), and drawn in plan, tagged as that program tags its caps.
    ''' </summary>
    Module ExportFoundationsModule
        Private Function j(ParamArray v() As Object) As String
            Return String.Join("#", v)
        End Function

        ''' <summary>
        ''' The four tables of a pile-cap project file, fields in File_Save_Ex's order; the label is the
        ''' display name.
        ''' </summary>
        Public Function SerializeToLines(fd As PilecapDesignData, displayName As String) As List(Of String)
            Dim lines As New List(Of String) From {"TABLE*pilecap",
                j(displayName, fd.SoCanh, fd.PhuongVe, fd.PhuongChinh, fd.Lx, fd.Ly, fd.Lx1, fd.Ly1, fd.H, fd.PileShape, fd.PileSize,
                  fd.IsXSection, fd.IsLapAtBottom, fd.LapLength, fd.Ht, fd.El, fd.IsHaveBeamLeft, fd.IsHaveBeamRight, fd.IsHaveBeamUp,
                  fd.IsHaveBeamDown, fd.BeamXl, fd.BeamBl, fd.BeamHl, fd.BeamXr, fd.BeamBr, fd.BeamHr, fd.BeamXu, fd.BeamBu, fd.BeamHu,
                  fd.BeamXd, fd.BeamBd, fd.BeamHd, fd.HCoCot, fd.SlckDaiMong, fd.TCaoDoNen, fd.TCaoDoTN),
                "TABLE*pile"}
            lines.AddRange(fd.Piles.Select(Function(p) j(p.X, p.Y)))
            lines.Add("TABLE*rebar")
            lines.Add(j(fd.IsHaveTopBar, fd.IsHaveMidBar, fd.IsHaveTypicalBar, fd.Fxb, fd.Axb, fd.Shxb, fd.Fyb, fd.Ayb, fd.Shyb,
                        fd.Fxt, fd.Axt, fd.Shxt, fd.Fyt, fd.Ayt, fd.Shyt, fd.Fm, fd.Am, fd.Shm, fd.Ft, fd.At, fd.Sht, fd.Sht2, fd.Sht3,
                        fd.IsHaveBasementFloor, fd.BendLength, fd.BasementFloorThick, fd.Sht4))
            lines.Add("TABLE*column")
            lines.AddRange(fd.Columns.Select(Function(c) j(c.Shape, c.Cx, c.Cy, c.X, c.Y, c.Ncx, c.Ncy, c.IsSingle, c.F1, c.Sh1,
                                                             c.F2, c.Sh2, c.F3, c.A3, c.Sh3)))
            Return lines
        End Function

        ''' <summary>
        ''' One cap in plan, centred on pos: its Lx x Ly outline on LA_BT carrying the pile-cap program's
        ''' MONGCOC_VALLAVAN / MONGCOC_VALLAVAN.TH data (with the project lines), its piles and columns, the
        ''' two overall dimensions and the name under it. Sizes are in drawing units (mm).
        ''' </summary>
        Public Sub DrawOnePilecapWithXData(displayName As String, d As PilecapDesignData, pos As Point3d, sc As Double,
                                           dimStyleId As ObjectId, tr As Transaction, btr As BlockTableRecord)
            Dim add = Sub(e As Entity)
                          btr.AppendEntity(e) : tr.AddNewlyCreatedDBObject(e, True)
                      End Sub
            Dim p0 = New Point3d(pos.X - d.Lx / 2.0, pos.Y - d.Ly / 2.0, 0), p1 = New Point3d(pos.X + d.Lx / 2.0, pos.Y + d.Ly / 2.0, 0)
            Dim outline = Mat_Bang_Dam.Curves.FromExtents(p0, p1)
            SetLayer(outline, LA_BT) : outline.Closed = True
            Dim cxs = String.Join(";", d.Columns.Select(Function(c) c.Cx))
            Dim cys = String.Join(";", d.Columns.Select(Function(c) c.Cy))
            Dim col = If(d.Columns.FirstOrDefault(), New ColumnData())
            outline.XData = InitXdata("MONGCOC_VALLAVAN", displayName, CDbl(d.Lx), CDbl(d.Ly), CDbl(d.H), CDbl(d.Lx1), CDbl(d.Ly1),
                                      CDbl(col.Cx), CDbl(col.Cy), d.HCoCot, 0.0, "", cxs, cys)
            Dim th = InitXdata("MONGCOC_VALLAVAN.TH", d.H, "", d.PhuongVe, CDbl(d.Lx), CDbl(d.Ly), cxs, cys, 0.0, CDbl(d.Lx1), CDbl(d.Ly1))
            For Each line In SerializeToLines(d, displayName)
                th.Add(New TypedValue(1000, line))
            Next
            outline.XData = th
            add(outline)

            ' Piles: a circle of the pile size (shape 1) or a square, at their offsets from the centre.
            For Each p In d.Piles
                Dim c = New Point3d(pos.X + p.X, pos.Y + p.Y, 0)
                Dim pile As Entity = If(d.PileShape = 1, CType(New Circle(c, Vector3d.ZAxis, d.PileSize / 2.0), Entity),
                    Mat_Bang_Dam.Curves.FromExtents(New Point3d(c.X - d.PileSize / 2.0, c.Y - d.PileSize / 2.0, 0),
                                                    New Point3d(c.X + d.PileSize / 2.0, c.Y + d.PileSize / 2.0, 0)))
                SetLayer(pile, LA_BT) : add(pile)
            Next
            For Each c In d.Columns
                Dim cc = New Point3d(pos.X + c.X, pos.Y + c.Y, 0)
                Dim colPl = Mat_Bang_Dam.Curves.FromExtents(New Point3d(cc.X - c.Cx / 2.0, cc.Y - c.Cy / 2.0, 0),
                                                            New Point3d(cc.X + c.Cx / 2.0, cc.Y + c.Cy / 2.0, 0))
                SetLayer(colPl, LA_BT) : colPl.Closed = True : add(colPl)
            Next

            Dim gap = 500 * ExportHelper.GetSF(sc)
            Dim dimX As New RotatedDimension(0, p0, New Point3d(p1.X, p0.Y, 0), New Point3d(pos.X, p0.Y - gap, 0), "", dimStyleId)
            Dim dimY As New RotatedDimension(Math.PI / 2, p0, New Point3d(p0.X, p1.Y, 0), New Point3d(p0.X - gap, pos.Y, 0), "", dimStyleId)
            SetLayer(dimX, LA_DIM) : add(dimX)
            SetLayer(dimY, LA_DIM) : add(dimY)

            Dim txt As New DBText
            txt.SetDatabaseDefaults()
            txt.TextString = displayName
            txt.Height = ExportHelper.GetTextH(sc)
            txt.HorizontalMode = TextHorizontalMode.TextCenter
            txt.VerticalMode = TextVerticalMode.TextVerticalMid
            txt.AlignmentPoint = New Point3d(pos.X, p0.Y - 2 * gap, 0)
            SetLayer(txt, LA_TEXT) : add(txt)
        End Sub
    End Module
End Namespace
