' Places a rotated dimension along the beam centre lines of the selected line entities and tags
' each with beam-section data. VeMatbangDam drives the work: VeTimDamMB clones the selected curves
' and marks the originals with xdata, and FindCenterLinesMB keeps only the pieces joined to other
' pieces at both ends. Each kept piece gets a dimension in the current space, then the collected
' dimension ids go to MBApply and MBApply1. The clones and pieces live only in memory and are
' disposed by the stage that no longer needs them.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms


Namespace Mat_Bang_Dam
Module DrawMBMBOffsets
    Public PLS As New List(Of Curve)
    Public PLSOffset As New List(Of Curve)
    ''' <summary>
    ''' Returns without drawing anything when nothing is selected or the "SDIM25" dimension style
    ''' cannot be found.
    ''' </summary>
    Public Sub VeMatbangDam(ByVal cl As MongBang)
        Dim doc = Curs.Document
        Dim ed = doc.Editor
        Dim ids = EDs.Select(ed, {0, "*LINE"})
        If ids.Count = 0 Then Return

        Using doc.LockDocument()
            '----------for default------------------------------------------------
            InitContents()
            Dim db = Curs.Database
            Dim dim1 As ObjectId = Search(db, "SDIM25", TBType.DimStyle)
            If dim1 = ObjectId.Null Then
                MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                Return
            End If

            '----------------------------------------------------------------------
            Dim plss = VeTimDamMB(ids)
            Dim clmTT As New MongBang With {
                .Name = cl.Name,
                .B = cl.B,
                .Dx = 0.5 * cl.B,
                .W = CDouble(cl.BHx, 0),
                .Hdm = cl.Hdm,
                .H1 = cl.H1,
                .H2 = cl.H2,
                .Hd = cl.Hd,
                .DWx = 0.5 * CDouble(cl.BHx, 0)
            }
            Dim clmPP As New MongBang With {
                .Name = cl.Name,
                .B = cl.B,
                .Dx = 0.5 * cl.B,
                .W = CDouble(cl.BHy, 0),
                .Hdm = cl.Hdm,
                .H1 = cl.H1,
                .H2 = cl.H2,
                .Hd = cl.Hd,
                .DWx = 0.5 * CDouble(cl.BHy, 0)
            }
            Dim idcols As New ObjectIdCollection
            Using tr = Curs.Start(Nothing)
                Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each pli As Autodesk.AutoCAD.DatabaseServices.Curve In plss
                    If Length(pli) < 10 Then Continue For
                    Dim angl = pli.StartPoint.GetAngleTo(pli.EndPoint)
                    ' Near-horizontal runs (for example 10° or 180°) use the BHx section, and all
                    ' other angles use the BHy section.
                    Dim as1 As Boolean = (angl > (315 * Math.PI / 180)) OrElse (angl < 0.25 * Math.PI) OrElse Maths.Inside(angl, 0.75 * Math.PI, 1.25 * Math.PI)
                    Dim p1 = GetUpperLeft(pli.StartPoint, pli.EndPoint)
                    Dim p2 = GetLowerRight(pli.StartPoint, pli.EndPoint)
                    ' p1 and p2 come from the same two endpoints, so the measured length stays the
                    ' same whichever way the curve was drawn. The text sits at their midpoint.
                    Dim [dim] As New RotatedDimension(angl, p1, p2, p1.MidPointTo(p2, 0.5), cl.GetTXT(), dim1)
                    SetLayer([dim], LA_DIM)
                    If as1 Then clmTT.SaveTo([dim])
                    If Not as1 Then clmPP.SaveTo([dim])
                    Dim tscale As Double = 0
                    ' A value typed in the height box that is zero or cannot be parsed leaves the
                    ' style's text height in place.
                    If ToDouble(MyCommands._TaoMBWPF.tbChieuCao.Text, 0) > 0.001 Then
                        tscale = ToDouble(MyCommands._TaoMBWPF.tbChieuCao.Text, 0)
                    End If
                    If tscale > 0.001 Then
                        [dim].Dimtxt = tscale

                        ' Dividing by the dimension scale keeps the displayed text at the typed
                        ' height. For example, a typed 250 with Dimscale 50 stores Dimtxt = 5.
                        If [dim].Dimscale > 0.001 Then
                            tscale /= [dim].Dimscale
                            [dim].Dimtxt = tscale
                        End If
                    End If
                    idcols.Add([dim].ToDatabase(tr, btr))
                Next
                ' The centre-line pieces were never added to the database, so they are disposed
                ' here once their dimensions exist.
                For Each pc As Curve In plss
                    pc.Dispose()
                Next

                tr.Commit()
            End Using
            ' Runs after the transaction commits so that both passes see the saved dimensions.
            MBApply.MB_apply(idcols, False)
            MBApply1.MB_apply1(idcols, False)
        End Using
    End Sub

    ''' <summary>
    ''' Compares the distance from p1 to the upper-left and lower-right points built from p1 and the
    ''' closest point on cv, and returns true when the upper-left one is nearer.
    ''' </summary>
    Function IsUpperLeft(ByVal p1 As Point3d, ByVal cv As Curve) As Boolean
        Return p1.Dist2d(p1.GetUpperLeft(p1.GetClosestPointTo(cv, True))) < p1.Dist2d(p1.GetLowerRight(p1.GetClosestPointTo(cv, True)))
    End Function
    Public Function VeTimDamMB(ByVal ids As List(Of ObjectId)) As List(Of Curve)
        Dim re As New List(Of Curve)
        Dim dwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db = dwg.Database
        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            Dim mcvs As New List(Of Curve)
            For Each id In ids
                ' Opened for write because the original entity receives xdata, while the later
                ' steps work only on its clone.
                Dim mcv = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                If mcv Is Nothing Then Continue For
                '----------add tạm dầm ngang để sửa nối-------------------------------------------
                mcvs.Add(TryCast(mcv.Clone, Curve))

                ' Tags the original and commits it, so the selected lines stay marked after the
                ' command.
                AddXdata(mcv, "MIVELIA.FOU.GRI", New Object() {"MIVELIA.FOU.GRI"})
            Next

            re = FindCenterLinesMB(mcvs)
            ' Clones that FindCenterLinesMB did not return are disposed here. The ones it returned
            ' belong to the caller.
            For Each cv As Curve In mcvs
                If Not re.Contains(cv) Then cv.Dispose()
            Next
            tr.Commit()
        End Using

        Return re
    End Function

    Public Function FindCenterLinesMB(ByVal mcvs As List(Of Curve)) As List(Of Curve)
        Dim re As New List(Of Curve)
        ' Splits the curves at their mutual intersections within a 0.001 tolerance, giving the
        ' pieces tested below.
        Dim dbs = Curves.BreakInSets(mcvs, 0.001)
        Princ(vbLf & "FindCenterLines: dbs=" & dbs.Count & " / mcvs=" & mcvs.Count, "")

        For Each c In dbs
            ' Endpoints count as joined within 0.1. Both ss1 and ss2 always include c itself.
            Dim ss1 = (From x As Curve In dbs
                       Where Maths.Eq(x.StartPoint.Dist2d(c.StartPoint), 0, 0.1) OrElse
                       Maths.Eq(x.EndPoint.Dist2d(c.StartPoint), 0, 0.1)).ToList
            Dim ss2 = (From x As Autodesk.AutoCAD.DatabaseServices.Curve In dbs
                       Where Maths.Eq(x.StartPoint.Dist2d(c.EndPoint), 0, 0.1) OrElse
                       Maths.Eq(x.EndPoint.Dist2d(c.EndPoint), 0, 0.1)).ToList
            ' A count above 1 means another piece touches that end. In a chain A-B, B-C, C-D, only
            ' B-C is kept, because the ends A and D touch nothing else.
            If ss1.Count > 1 AndAlso ss2.Count > 1 Then
                Dim c1 = c
                c1.ColorIndex = 30
                re.Add(c1)
            Else
                Continue For
            End If
        Next
        ' Only pieces that were neither kept nor among the inputs are disposed here. The inputs
        ' are left for the caller to dispose.
        For Each c In dbs
            Dim piece = TryCast(c, Curve)
            If piece IsNot Nothing AndAlso Not re.Contains(piece) AndAlso Not mcvs.Contains(piece) Then piece.Dispose()
        Next

        Return re
    End Function


End Module
End Namespace
