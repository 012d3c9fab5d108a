' Draws a plan-view beam layout from the lines and polylines the user picks: the picked curves are
' copied, split into pieces, and only pieces joined to other pieces at both ends are kept. Each
' kept piece gets a rotated dimension that carries beam data, and the ids of these dimensions go
' to GMApply1.GM_apply1. The picked originals stay in the drawing and are tagged with xdata. The
' in-memory copies are disposed once the dimensions are committed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.Mat_Bang_Dam.Offset_MB
Imports quameLin.Geometry
Imports CDECT = quameLin.Miscellaneous.Calculates_Cls.CDE_CauTruc

Namespace Mat_Bang_Dam
Module DrawMBGMOffsets1
    Public PLS As New List(Of Curve)
    Public PLSOffset As New List(Of Curve)
    Public Sub VeMatbangDam1(cl As GiangMong)
        Dim Doc = Curs.Document
        Dim ed As Editor = Doc.Editor
        Dim PL = EDs.Select(ed, 0, "*LINE")
        If PL.Count = 0 Then Exit Sub
        Using Doc.LockDocument
            Tbls.InitContents()
            Dim db = Curs.Database
            ' The SDIM25 dimension style must be found before anything is drawn; otherwise the
            ' user sees a message and nothing changes.
            Dim idDimstyle As ObjectId = Tbls.Search(db, "SDIM25", Tbls.TBType.DimStyle)
            If idDimstyle = ObjectId.Null Then
                MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                Exit Sub
            End If

            Dim lpt = VeTimDamMB1(PL)

            ' Beam data for pieces that run mostly along X uses width BHx, and data for the other
            ' pieces uses BHy; text that is not a number turns into width 0.
            Dim gmPTC As New GiangMong With {
                    .Name = cl.Name,
                    .B = cl.B,
                    .Dx = 0.5 * cl.B,
                    .W = Maths.CDouble(cl.BHx, 0),
                    .DWx = 0.5 * (Maths.CDouble(cl.BHx, 0)),
                    .CaoDo = cl.CaoDo
                }
            Dim gmPDUP As New GiangMong With {
                    .Name = cl.Name,
                    .B = cl.B,
                    .Dx = 0.5 * cl.B,
                    .W = Maths.CDouble(cl.BHy, 0),
                    .DWx = 0.5 * (Maths.CDouble(cl.BHy, 0)),
                    .CaoDo = cl.CaoDo
                }

            Dim idss = New ObjectIdCollection
            Using trans = Curs.Start(Nothing)
                Dim btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each cv In lpt
                    ' Pieces shorter than 10 drawing units get no dimension.
                    If Curves.Length(cv) < 10 Then Continue For
                    Dim angxy As Double = cv.StartPoint.GetAngleTo(cv.EndPoint)
                    ' Angles above 5.4978 or below 0.7854, or between 2.3562 and 3.9270, lie
                    ' within π/4 of the X axis; for example, an angle of 0.3 is treated as
                    ' horizontal and takes the BHx data.
                    Dim isPhuongNgang = (angxy > 5.497787143782138 OrElse angxy < 0.7853981633974483) _
                        OrElse (Maths.Inside(angxy, 2.356194490192345, 3.9269908169872414))
                    Dim pt1 = cv.StartPoint.GetUpperLeft(cv.EndPoint)
                    Dim pt2 = cv.StartPoint.GetLowerRight(cv.EndPoint)
                    Dim dimGt As New RotatedDimension(angxy, pt1, pt2, pt1.MidPointTo(pt2, 0.5), cl.GetTXT, idDimstyle)
                    dimGt.SetLayer(LA_DIM)
                    If isPhuongNgang Then gmPTC.SaveTo(dimGt)
                    If Not isPhuongNgang Then gmPDUP.SaveTo(dimGt)

                    Dim ch As Double = 0
                    ' The text height is read from the dialog and then divided by Dimscale, so
                    ' that Dimtxt times the scale gives the typed height; for example, 2.5 at
                    ' scale 50 stores 0.05.
                    If Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0.001 Then ch = Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0)
                    If ch > 0.001 Then
                        dimGt.Dimtxt = ch
                        If dimGt.Dimscale > 0.001 Then
                            ch /= dimGt.Dimscale
                            dimGt.Dimtxt = ch
                        End If
                    End If
                    idss.Add(dimGt.ToDatabase(trans, btr))
                Next
                trans.Commit()
            End Using
            ' These pieces were never added to the database, so they are disposed here after the
            ' commit.
            For Each c In lpt
                If c IsNot Nothing Then c.Dispose()
            Next
            GMApply1.GM_apply1(idss, False)
        End Using

    End Sub
    Public Function VeTimDamMB1(ids As List(Of ObjectId)) As List(Of Curve)
        Dim lps As New List(Of Curve)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim mcvs As New List(Of Curve)
            For Each id In ids
                Dim pl As Curve = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                If pl Is Nothing Then Continue For
                mcvs.Add(TryCast(pl.Clone, Curve))
                ' The original is opened for write so that it can be tagged, while only its clone
                ' goes into the center-line search.
                pl.AddXdata("MIVELIA.GM.GRI", "MIVELIA.GM.GRI")
            Next
            lps = FindCenterLinesMB1(mcvs)
            ' Clones that did not make it into the result are disposed; returned curves stay alive
            ' for the caller.
            For Each c In mcvs
                If c IsNot Nothing AndAlso Not lps.Contains(c) Then c.Dispose()
            Next
            tr.Commit()
        End Using
        Return lps
    End Function
    Public Function FindCenterLinesMB1(mcvs As List(Of Curve)) As List(Of Curve)
        Dim selectedLines As New List(Of Curve)
        ' The clones are split at their meeting points, using a tolerance of 0.001.
        Dim dbs = mcvs.BreakInSets(0.001)
        EDs.Princ($"{vbLf}FindCenterLines: dbs={dbs.Count}" & $" / mcvs={mcvs.Count}", "")

        For Each dba In dbs
            ' Each piece matches itself at its own end, so a count above 1 means at least one
            ' other piece ends within 0.1 of it; a lone piece counts 1 at each end and is dropped.
            If (From dbb In dbs Where (dbb.StartPoint.Dist2d(dba.StartPoint).Eq(0, 0.1) OrElse dbb.EndPoint.Dist2d(dba.StartPoint).Eq(0, 0.1))).Count > 1 AndAlso
               (From dbb In dbs Where (dbb.StartPoint.Dist2d(dba.EndPoint).Eq(0, 0.1) OrElse dbb.EndPoint.Dist2d(dba.EndPoint).Eq(0, 0.1))).Count > 1 Then
                dba.ColorIndex = 30
                selectedLines.Add(dba)
            End If
        Next
        For Each dba In dbs
            ' Only split pieces that are neither selected nor among the input clones are disposed.
            If dba IsNot Nothing AndAlso Not selectedLines.Contains(dba) AndAlso Not mcvs.Contains(dba) Then dba.Dispose()
        Next
        Return selectedLines
    End Function

End Module
End Namespace
