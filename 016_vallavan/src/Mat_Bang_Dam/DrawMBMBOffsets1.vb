' Lets the user pick line entities and draws a rotated dimension along each connected run as a
' beam mark. VeMatbangDam1 drives the flow: it selects, locks the document and checks for the
' dimension style. It then calls VeTimDamMB1, which clones and tags the picks and passes the
' clones to FindCenterLinesMB1 to keep only pieces joined at both ends. The dimensions are written
' in one transaction and their ids go to MB_apply1. The curves that come back are in-memory
' objects, and the caller disposes of them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports vallavan.Beam_Inf.Beam_Inf1Ex
Namespace Mat_Bang_Dam
Module DrawMBMBOffsets1
    Public PLS As New List(Of Curve)
    Public PLSOffset As New List(Of Curve)
    Sub VeMatbangDam1(ByVal cl As MongBang)
        Dim curDoc As Document = Curs.Document
        Dim ed As Editor = curDoc.Editor
        Dim dbs As List(Of ObjectId) = EDs.Select(ed, New Object() {0, "*LINE"})
        ' An empty selection ends the command before the document is locked.
        If dbs.Count = 0 Then Exit Sub
        Using lock = curDoc.LockDocument()
            InitContents()
            Dim db As Database = Curs.Database
            Dim oID As ObjectId = Search(db, "SDIM25", TBType.DimStyle)
            ' Without the SDIM25 dimension style nothing is drawn.
            If oID = ObjectId.Null Then
                MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")

                Exit Sub
            End If
            Dim mcvs As List(Of Curve) = VeTimDamMB1(dbs)
            ' Two templates hold half-breadth offsets: bw takes its width from BHx and bl from
            ' BHy. For example, B=200 and BHx=300 give Dx=100, W=300 and DWx=150.
            Dim bw As New MongBang With {.Name = cl.Name, .B = cl.B, .Dx = 0.5 * cl.B, .W = CDouble(cl.BHx, 0), .DWx = 0.5 * CDouble(cl.BHx, 0)}

            Dim bl As New MongBang With {.Name = cl.Name, .B = cl.B, .Dx = 0.5 * cl.B, .W = CDouble(cl.BHy, 0), .DWx = 0.5 * CDouble(cl.BHy, 0)}


            Dim lowerIds As New ObjectIdCollection
            Using tx = Start(Nothing)
                Dim cs As BlockTableRecord = TryCast(tx.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each brw As Curve In mcvs
                    ' Pieces shorter than 10 drawing units get no dimension.
                    If Length(brw) < 10 Then Continue For
                    Dim ga As Double = brw.StartPoint.GetAngleTo(brw.EndPoint)
                    ' isx is true within about 45 degrees of horizontal in either direction. For
                    ' example, ga=0.1 rad selects bw (BHx), and ga=1.6 rad selects bl (BHy).
                    Dim isx As Boolean = ga > Math.PI * 1.75 OrElse ga < Math.PI * 0.25 OrElse Maths.Inside(ga, Math.PI * 3 / 4, Math.PI * 5 / 4)
                    Dim ul As Point3d = brw.StartPoint.GetUpperLeft(brw.EndPoint)
                    Dim lr As Point3d = brw.StartPoint.GetLowerRight(brw.EndPoint)
                    Dim mbd As New RotatedDimension(ga, ul, lr, ul.MidPointTo(lr, 0.5), cl.GetTXT, oID)
                    SetLayer(mbd, LA_DIM)
                    If isx Then bw.SaveTo(mbd)
                    If Not isx Then bl.SaveTo(mbd)
                    Dim txH As Double = 0
                    ' The form's height is applied only above 0.001 and is divided by Dimscale.
                    ' For example, 250 with Dimscale 50 gives Dimtxt 5.
                    If ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0.001 Then txH = ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0)
                    If txH > 0.001 Then
                        mbd.Dimtxt = txH
                        If mbd.Dimscale > 0.001 Then
                            txH = txH / mbd.Dimscale
                            mbd.Dimtxt = txH
                        End If
                    End If
                    lowerIds.Add(mbd.ToDatabase(tx, cs))
                Next
                tx.Commit()
            End Using
            ' The centre-line curves were never added to the database, so they are disposed after
            ' commit.
            For Each pc As Curve In mcvs
                pc.Dispose()
            Next
            MB_apply1(lowerIds, False)
        End Using
    End Sub

    Public Function VeTimDamMB1(ByVal ids As List(Of ObjectId)) As List(Of Curve)
        Dim lst As New List(Of Curve)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tx As Transaction = db.TransactionManager.StartTransaction

            Dim curSpace As BlockTableRecord = TryCast(tx.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim lcCurves As New List(Of Curve)
            For Each id As ObjectId In ids

                ' Each picked curve is opened for write so it can carry the xdata tag. Only its
                ' clone enters the search, and the original stays in the drawing.
                Dim c As Curve = TryCast(tx.GetObject(id, OpenMode.ForWrite), Curve)
                If c Is Nothing Then Continue For
                lcCurves.Add(TryCast(c.Clone, Curve))
                AddXdata(c, "MIVELIA.FOU.GRI", New Object() {"MIVELIA.FOU.GRI"})
            Next
            lst = FindCenterLinesMB1(lcCurves)
            For Each lc As Curve In lcCurves
                ' Clones that were not returned are disposed here, while the returned ones are
                ' left to the caller.
                If lc IsNot Nothing AndAlso Not lst.Contains(lc) Then lc.Dispose()
            Next

            tx.Commit()
        End Using
        Return lst
    End Function

    Public Function FindCenterLinesMB1(mcvs As List(Of Curve)) As List(Of Curve)
        Dim Res As New List(Of Curve)
        Dim dbs As List(Of Curve) = BreakInSets(mcvs, 0.001)
        Princ(vbLf & "FindCenterLines: dbs=" & dbs.Count & " / mcvs=" & mcvs.Count, "")
        For Each ffo As Curve In dbs
            ' A piece counts itself, so a count above one means another piece has an end within
            ' 0.1 of this point. Both ends must pass, which drops dangling pieces.
            If dbs.Where(Function(x) Maths.Eq(x.StartPoint.Dist2d(ffo.StartPoint), 0, 0.1) OrElse Maths.Eq(x.EndPoint.Dist2d(ffo.StartPoint), 0, 0.1)).Count > 1 AndAlso
                dbs.Where(Function(x) Maths.Eq(x.StartPoint.Dist2d(ffo.EndPoint), 0, 0.1) OrElse Maths.Eq(x.EndPoint.Dist2d(ffo.EndPoint), 0, 0.1)).Count > 1 Then
                ffo.ColorIndex = 30
                Res.Add(ffo)

            End If

        Next
        For Each d As Curve In dbs
            ' Pieces that are neither kept nor among the input curves are disposed. The inputs
            ' stay with the caller.
            If Not Res.Contains(d) AndAlso Not mcvs.Contains(d) Then d.Dispose()
        Next
        Return Res
    End Function
End Module
End Namespace
