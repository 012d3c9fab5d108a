' Places rotated dimensions along center lines found among the user's selected line entities.
' VeTimDamGM tags each selected entity with xdata, then hands clones to FindCenterLinesGM, which
' keeps only pieces from Curves.BreakInSets that are joined to other pieces at both ends. Each
' kept piece at least 10 long gets a rotated dimension with the SDIM25 style on layer LA_DIM. One
' of two GiangMong templates built from the input, chosen by the line's direction, is saved onto
' that dimension. All of this runs under a document lock, and the new dimension ids are passed to
' the grip-data routines.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

Namespace Mat_Bang_Dam
Module DrawMBGMOffsets
    Public PLS As New List(Of Curve)
    Public PLSOffset As New List(Of Curve)
    ''' <summary>
    ''' Does nothing on an empty selection; if SDIM25 is missing it shows a message and stops before
    ''' VeTimDamGM, so no entity is tagged with xdata.
    ''' </summary>
    Public Sub VeMatbangDam(cl As GiangMong)
        Dim doc As Document = Curs.Document
        Dim ed As Editor = doc.Editor
        Dim ids = EDs.Select(ed, 0, "*LINE")
        If ids.Count = 0 Then Exit Sub
        Using doc.LockDocument()
            Tbls.InitContents()
            Dim db As Database = Curs.Database
            Dim dimsdid As ObjectId = Tbls.Search(db, "SDIM25", Tbls.TBType.DimStyle)
            If dimsdid = ObjectId.Null Then
                MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                Exit Sub
            End If

            ' >> Tìm đường tim dầm (không thể hiện ra ngoài cad)
            Dim cvs = VeTimDamGM(ids)


            ' Template for near-horizontal lines: width is the first BHx value, Dx is half of B
            ' and DWx is half of that width; CopyCauTao then copies the remaining construction
            ' data from cl.
            Dim GM_UL_RotatedDimer = New GiangMong() With {
                .Name = cl.Name,
                .B = cl.B,
                .Dx = 0.5 * cl.B,
                .W = cl.BHx.CDouble(0),
                .H1 = cl.H1,
                .H2 = cl.H2,
                .Hd = cl.Hd,
                .LoaiMong = cl.LoaiMong,
                .DWx = 0.5 * cl.BHx.CDouble(0)
            }
            TongHopGiangMongs.CopyCauTao(GM_UL_RotatedDimer, cl)

            ' Same as the template above but for near-vertical lines, taking its width from the
            ' first BHy value.
            Dim GM_LR_RotatedDimer = New GiangMong() With {
                .Name = cl.Name,
                .B = cl.B,
                .Dx = 0.5 * cl.B,
                .W = cl.BHy.CDouble(0),
                .H1 = cl.H1,
                .H2 = cl.H2,
                .Hd = cl.Hd,
                .LoaiMong = cl.LoaiMong,
                .DWx = 0.5 * cl.BHy.CDouble(0)
            }
            TongHopGiangMongs.CopyCauTao(GM_LR_RotatedDimer, cl)

            Dim dims As New ObjectIdCollection
            ' >> Vẽ đường dim trên line
            Using t As Transaction = Curs.Start(Nothing)
                Dim bt As BlockTableRecord = TryCast(t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each cv As Curve In cvs
                    If Curves.Length(cv) < 10 Then Continue For
                    Dim ang = cv.StartPoint.GetAngleTo(cv.EndPoint)
                    ' True when the direction is within 45 degrees of the X axis either way, so
                    ' 0.1 rad or 3.2 rad selects the BHx template, while 1.6 rad (nearly vertical)
                    ' selects the BHy one.
                    Dim IsRightDim = ang > Math.PI * 1.75 OrElse ang < Math.PI * 0.25 OrElse Maths.Inside(ang, Math.PI * 0.75, Math.PI * 1.25)
                    Dim upl = BeamInforExtensions.GetUpperLeft(cv.StartPoint, cv.EndPoint)
                    Dim lor = BeamInforExtensions.GetLowerRight(cv.StartPoint, cv.EndPoint)

                    ' The dimension line follows the segment's own angle between its upper-left
                    ' and lower-right ends, with the text at their midpoint and the text string
                    ' from cl.GetTXT().
                    Dim rt = New RotatedDimension(ang, upl, lor, upl.MidPointTo(lor, 0.5), cl.GetTXT(), dimsdid)
                    Tbls.SetLayer(rt, LA_DIM)

                    If IsRightDim Then GM_UL_RotatedDimer.SaveTo(rt)
                    If Not IsRightDim Then GM_LR_RotatedDimer.SaveTo(rt)

                    Dim TextHeight As Double = 0.0
                    If MyCommands._TaoGMWPF.tbChieuCao.Text.ToDouble(0.0) > 0.001 Then
                        TextHeight = MyCommands._TaoGMWPF.tbChieuCao.Text.ToDouble(0.0)
                    End If
                    ' A height at or below 0.001 leaves the style's text height unchanged.
                    If TextHeight > 0.001 Then
                        Dim [dim] = TryCast(rt, Dimension)
                        [dim].Dimtxt = TextHeight
                        ' The height is divided by the dimension scale, so 2.5 with Dimscale 100
                        ' gives Dimtxt 0.025; if the scale is not positive, the raw value stays.
                        If [dim].Dimscale > 0.001 Then
                            TextHeight /= [dim].Dimscale
                            [dim].Dimtxt = TextHeight
                        End If
                    End If

                    dims.Add(rt.ToDatabase(t, bt))
                Next
                t.Commit()
            End Using
            ' The center lines are never added to the database, so they are disposed once their
            ' dimensions are committed.
            For Each cv As Curve In cvs
                cv.Dispose()
            Next


            '>> Lưu data for grips 
            GMApply.GM_apply(dims, False)
            GMApply1.GM_apply1(dims, False)
        End Using
    End Sub
    Public Function IsUpperLeft(p1 As Point3d, cv As Curve) As Boolean

        ' The closest point is taken on the extended curve; the result is true when p1 is nearer
        ' the upper-left than the lower-right point of the pair made by p1 and that closest point.
        Return p1.Dist2d(GetUpperLeft(p1, p1.GetClosestPointTo(cv, True))) < p1.Dist2d(GetLowerRight(p1, p1.GetClosestPointTo(cv, True)))
    End Function


    Private Function VeTimDamGM(ids As List(Of ObjectId)) As List(Of Curve)
        Dim cvs As New List(Of Curve) ' >> Cac duong tam dam
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using t As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTableRecord = TryCast(t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim ocs As New List(Of Curve)
            For Each id In ids
                ' Originals are opened for write only so they can receive the xdata tag; all
                ' geometry work uses the clones.
                Dim cv As Curve = TryCast(t.GetObject(id, OpenMode.ForWrite), Curve)
                If cv Is Nothing Then Continue For

                ocs.Add(TryCast(cv.Clone, Curve))
                cv.AddXdata("MIVELIA.GM.GRI", "MIVELIA.GM.GRI")
            Next


            cvs = FindCenterLinesGM(ocs)
            For Each oc In ocs
                ' Clones that are not returned are disposed here, and the returned ones are
                ' disposed by the caller after dimensioning.
                If Not cvs.Contains(oc) Then oc.Dispose()
            Next
            ' >> Luu dl lên mat bang dam 
            t.Commit()
        End Using
        Return cvs
    End Function

    Private Function FindCenterLinesGM(mcvs As List(Of Curve)) As List(Of Curve)
        Dim cenlines As New List(Of Curve) ' >> Cac duong tam dam
        Dim dbs As List(Of Curve) = Curves.BreakInSets(mcvs, 0.001)
        EDs.Princ(vbLf & "FindCenterLines: dbs=" & dbs.Count & " / mcvs=" & mcvs.Count, "")
        For Each eq As Curve In dbs
            ' A piece is kept only if each end lies within 0.1 of an end of at least one other
            ' piece; the piece always matches itself, hence the check for more than 1. A piece
            ' with a free end, such as a stub past a junction, is dropped.
            If dbs.Where(Function(x) x.StartPoint.Dist2d(eq.StartPoint).Eq(0, 0.1) OrElse x.EndPoint.Dist2d(eq.StartPoint).Eq(0, 0.1)).Count > 1 AndAlso
           dbs.Where(Function(x) x.StartPoint.Dist2d(eq.EndPoint).Eq(0, 0.1) OrElse x.EndPoint.Dist2d(eq.EndPoint).Eq(0, 0.1)).Count > 1 Then
                eq.ColorIndex = 30
                cenlines.Add(eq)
            End If
        Next
        Return cenlines
    End Function

End Module
End Namespace
