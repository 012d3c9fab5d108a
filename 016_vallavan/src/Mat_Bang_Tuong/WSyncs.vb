' Pushes edited wall settings onto the selected wall dimensions and curves, then rebuilds every
' wall connected to them. MCRSync takes the selection held by the WPF form and, under a document
' lock, calls RMC_Update_Infor first. Only when that reports a change in width or offset does it
' call RMC_Delete_All, which grows the selection to all touching wall dimensions and erases their
' break curves. The grown id list then goes to W_apply for redrawing. GetWallInfors reads the
' dimensions and GetConnected decides nearness while the selection grows.
Imports System.Data.Common
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.MoveDatas
Imports vallavan.Mat_Bang_Dam.UTCrossing


Namespace Mat_Bang_Tuong
Module WSyncs

    Public Sub MCRSync(beam As WallInfor)
        Dim IDS As List(Of ObjectId) = MyCommands._TaoTuongWPF.SelectedSet
        EDs.Princ($"{vbLf}MCRSync: Preparing to Sync: ids={IDS.Count}", "")
        If (IDS.Count > 0) Then
            Using EDs.DOC().LockDocument()
                Dim OK As Boolean = RMC_Update_Infor(IDS, beam)
                If OK Then
                    Dim AllIDS As List(Of ObjectId) = RMC_Delete_All(IDS)
                    WApply.W_apply(AllIDS.ToCollection, False)
                End If
            End Using
        End If
    End Sub


    Private Function RMC_Delete_All(IDS As List(Of ObjectId)) As List(Of ObjectId)
        Dim RS As New List(Of ObjectId)

        Dim ed As Editor = Curs.Editor

        Dim LINE_IDS As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*LINE,ARC", -3, 1001, "vallaVan.MBT.BEA.MIA")
        Dim RD_IDS As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*DIMENSION", -3, 1001, "vallaVan.MBT.BEA")
        '***************************************************

        Dim RDS As New List(Of ObjectId)
        Dim PC As New Dictionary(Of WallInfor, ObjectIdCollection) ' PC: paired cut-Cat cap  & passed 
        Using trans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim BSCT As List(Of WallInfor) = GetWallInfors(IDS, trans)
            Dim BSCTL_NOT_CLICKED As List(Of WallInfor) = GetWallInfors(RD_IDS.Except(IDS), trans) ' RD_IDs minus IDs: to avoid duplicate

            Dim BSCTL As List(Of WallInfor) = GetConnected(BSCT, BSCTL_NOT_CLICKED)
            ' Grows the set in passes: each pass moves every unclicked dimension near any wall
            ' already in BSCT into BSCT, and the loop stops once a pass finds none.
            While BSCTL.Any
                BSCT.Add(BSCTL) ' add mor rd to list
                BSCTL_NOT_CLICKED.Remove(BSCTL) ' remove currnet connected lists, except BSCT lists
                BSCTL = GetConnected(BSCT, BSCTL_NOT_CLICKED)
            End While

            '***************************************************
            Dim BREAK_LINES As List(Of Curve) = LINE_IDS.ToList(Of Curve)(trans, OpenMode.ForWrite, Nothing)
            For Each line In BREAK_LINES
                ' A break curve is erased when either of the two ids read from it through IDNth
                ' matches a wall in the grown set.
                Dim ID1 = line.IDNth(1, "")
                Dim ID2 = line.IDNth(2, "")
                If BSCT.Any(Function(x) x.ObjectId = ID1 OrElse x.ObjectId = ID2) Then
                    line.Erase(True)
                End If
            Next
            '***************************************************

            RS = BSCT.Select(Function(x) x.ObjectId).ToList
            trans.Commit()
        End Using

        Return RS


    End Function

    Public Function GetWallInfors(IDS As IEnumerable(Of ObjectId), tr As Transaction) As List(Of WallInfor)
        Dim results As New List(Of WallInfor)

        For Each id As ObjectId In IDS
            Dim RD As RotatedDimension = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
            If RD IsNot Nothing Then
                ' Ids that are not rotated dimensions are skipped, and so are dimensions measuring
                ' 1 or less.
                If (RD.Measurement > 1) Then
                    results.Add(WallInfor.ReadFrom(RD))
                End If
            End If
        Next

        Return results
    End Function


    Public Function GetConnected(rds0 As List(Of WallInfor), rds As List(Of WallInfor)) As List(Of WallInfor)
        Dim results As New List(Of WallInfor)
        For Each c1 In rds
            ' Two walls connect when the 2D distance between their extension-point midpoints is
            ' under 1.1 times the sum of their measurements: for 200 and 300 the limit is 550, so
            ' midpoints 500 apart connect and midpoints 600 apart do not.
            If rds0.Any(Function(x) x.RD.XLine1Point.MidPointTo(x.RD.XLine2Point, 0.5).Dist2d(c1.RD.XLine1Point.MidPointTo(c1.RD.XLine2Point, 0.5)) < 1.1 * (x.RD.Measurement + c1.RD.Measurement)) Then
                results.Add(c1)
            End If
        Next
        Return results
    End Function


    Private Function RMC_Update_Infor(IDS As List(Of ObjectId), beam As WallInfor) As Boolean

        Dim ed As Editor = Curs.Editor

        Dim LINE_IDS As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*LINE,ARC", -3, 1001, "vallaVan.MBT.BEA.MIA")

        '***************************************************

        Dim RDS As New List(Of ObjectId)
        Dim PC As New Dictionary(Of WallInfor, ObjectIdCollection) ' PC: paired cut-Cat cap  & passed 
        Dim OK As Boolean = False
        Using trans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            For Each ID As ObjectId In IDS
                ' Opened for write even when the entity is erased or on a locked layer.
                Dim obj As Entity = TryCast(trans.GetObject(ID, OpenMode.ForWrite, True, True), Entity)
                If obj Is Nothing OrElse obj.Bounds.HasValue = False Then Continue For

                Dim BREAK_LINE As Curve = TryCast(obj, Curve)
                ' Curves longer than 1 only take the new settings and skip the dimension handling
                ' below.
                If BREAK_LINE IsNot Nothing AndAlso BREAK_LINE.Length > 1 Then

                    beam.SaveTo(BREAK_LINE)
                    Continue For
                End If

                Dim RD As RotatedDimension = TryCast(obj, RotatedDimension)
                If RD IsNot Nothing Then
                    Dim BC As WallInfor = WallInfor.ReadFrom(RD)
                    ' CHANGE_LINE tracks width or height changes beyond 0.1 and only decides
                    ' whether the text is rewritten. The return value ignores height, so an edit
                    ' that changes only height returns False and MCRSync skips the rebuild.
                    Dim CHANGE_LINE As Boolean = Not (beam.H.Eq(BC.H, 0.1) AndAlso (beam.B.Eq(BC.B, 0.1)))
                    ' OK stays true once any dimension in IDS reports a change.
                    OK = OK OrElse Not (beam.B.Eq(BC.B, 0.1) AndAlso beam.Dx.Eq(BC.Dx, 0.1))
                    ' Width and height are copied only when above 1, while the offset is always
                    ' copied.
                    If beam.B > 1 Then BC.B = beam.B
                    If beam.H > 1 Then BC.H = beam.H
                    If beam.Dx <> BC.Dx Then BC.Dx = beam.Dx 'important
                    ' Example: B 200, Dx 100, Dimtsz 2.5 and Dimscale 20 give 100 + 25 = 125, and
                    ' the dimension line is placed that far from the extension-point midpoint, at
                    ' right angles to them.
                    Dim moi As Double = BC.B - BC.Dx + 0.5 * RD.Dimtsz * RD.Dimscale ' distance from dim to wall
                    RD.DimLinePoint = RD.XLine1Point.MidPointTo(RD.XLine2Point, 0.5).Polar(RD.XLine1Point.GetAngleTo(RD.XLine2Point) + PI / 2, moi)

                    ' A non-empty prefix in the form's text box replaces the wall name before the
                    ' text is built.
                    If MyCommands._TaoTuongWPF.tbTienToKhac.Text <> "" Then BC.Name = MyCommands._TaoTuongWPF.tbTienToKhac.Text
                    If (BC.B > 0) OrElse (CHANGE_LINE) Then RD.DimensionText = BC.GetTXT

                    BC.SaveTo(RD)
                End If
            Next


            trans.Commit()
        End Using

        Return OK

    End Function
End Module
End Namespace
