' Places door and window blocks on a floor plan along the nearest wall, driven by a repeating
' sequence of jigs. ChenCuaMatBang loops over a first-point jig and, for each accepted point,
' either snaps to the jig's polyline or asks for a second point, then either inserts directly or
' asks for a door direction. GetBrJig produces each preview reference by running it through
' AddDoor inside a transaction and keeping a copy. AddDoor is the one step that writes the final
' reference, its properties and attributes to the current space. GetDoorDBS builds the same block
' only to return its exploded entities.
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Tuong

Module InsertDoorExts

<System.Runtime.CompilerServices.Extension()>
Public Function ChenCuaMatBang(seg0 As Mat_Bang_Dam.ItemSegment, Optional Mid As Boolean = False,
                               Optional Left As Boolean = True, Optional Right As Boolean = False) As PromptStatus

    ' The block name is checked before any lookup, so an empty name fails here with the Error
    ' status.
    Dim db = Curs.Database, ed = AcApp.DocumentManager.MdiActiveDocument.Editor
    If String.IsNullOrEmpty(seg0.BlockName) Then
        MsgBox("Không tồn tại block: " & seg0.BlockName)
        Return PromptStatus.Error
    End If

    Dim blkid = Tbls.Search(db, seg0.BlockName, Tbls.TBType.Block)
    If blkid.IsNull Then
        ' When the first lookup finds no block, Khoi_Tao_sxcad is called and the search is retried
        ' once. Only a second miss aborts.
        Khoi_Tao_sxcad()
        blkid = Tbls.Search(db, seg0.BlockName, Tbls.TBType.Block)
    End If
    If blkid.IsNull Then
        MsgBox("Không Tìm thấy block trong thư viện: " & seg0.BlockName)
        Return PromptStatus.Error
    End If

    Dim walls = TongHopTuongSimple(True)

    Dim br As New BlockReference(Point3d.Origin, blkid)
    Dim atrs As New List(Of AttributeReference)

    ' The clone-and-cast test runs once before any prompting, so an uncloneable reference aborts
    ' with Error instead of failing inside the loop.
    Dim brOK = CType(br.Clone, BlockReference)
    If brOK Is Nothing Then br.Dispose() : Return PromptStatus.Error
    brOK.Dispose()

    Dim op2 As New JigPromptPointOptions(If(Defs.vie, vbLf & "Xác định điểm đầu", vbLf & "Specify first point"))
    op2.Keywords.Add("Center") : op2.Keywords.Add("Left") : op2.Keywords.Add("Right")
    op2.UserInputControls = UserInputControls.Accept3dCoordinates
    op2.UserInputControls = op2.UserInputControls Or UserInputControls.NullResponseAccepted

    Dim br00 As BlockReference = GetBrJig(br, seg0)
    Dim firstLoop As Boolean = True

    Dim jigf As New JigFirstPoint(br00, seg0, walls, op2, Mid, Left, Right)
    Dim res As PromptResult = ed.Drag(jigf)

    ' Each pass ends by rebuilding the preview and jig from the current Mid, Left and Right flags.
    ' Keywords therefore change only the next preview, and a cancel or empty response ends the
    ' command with OK.
    While res.Status = PromptStatus.Keyword OrElse res.Status = PromptStatus.OK

        If res.Status = PromptStatus.Keyword Then

            If res.StringResult = "Center" Then
                Mid = True
                Left = False
                Right = False
            ElseIf res.StringResult = "Left" Then
                Left = True
                Mid = False
                Right = False
            ElseIf res.StringResult = "Right" Then
                Right = True
                Left = False
                Mid = False
            End If

        End If

        If res.Status = PromptStatus.OK Then

            firstLoop = False

            op2.BasePoint = jigf.dragPoint
            op2.UseBasePoint = True
            op2.Cursor = CursorType.RubberBand

            Dim pt As Point3d = jigf.dragPoint

            ' The nearest wall is the one with the smallest MinDist from the picked point. When
            ' walls is empty, c0 stays Nothing and seg keeps seg0.T.
            Dim c0 As WallInfor = walls.OrderBy(Function(x) Mat_Bang_Dam.TimGiaoCat.MinDist(x.Curve, pt, False)).FirstOrDefault

            Dim seg As New Mat_Bang_Dam.ItemSegment() With {
                .BlockName = seg0.BlockName, .Name = seg0.Name, .ItemSegmentType = seg0.ItemSegmentType,
                .B = seg0.B, .H = seg0.H, .T = seg0.T, .E = seg0.E, .P01 = br00.Position}

            If c0 IsNot Nothing Then
                seg.T = c0.B
                ' The wall thickness is also written back to seg0, so later previews built from
                ' seg0 use the last wall's thickness.
                seg0.T = c0.B
            End If

            ' A pick within 2000 units of the jig's polyline is snapped onto it, and the
            ' second-point prompt is skipped.
            If jigf.Pline IsNot Nothing AndAlso Mat_Bang_Dam.TimGiaoCat.MinDist(jigf.Pline, pt, False) < 2000 Then

                pt = jigf.Pline.GetClosestPointTo(pt, False)

                brOK = CType(br.Clone, BlockReference)
                brOK.Rotation = br00.Rotation
                brOK.Position = pt

                ' For names matched by Any("sổ", "so"), the preview's full transform is reused and
                ' the block is inserted with no direction prompt.
                If seg0.BlockName.Any("sổ", "so") Then
                    brOK.BlockTransform = br00.BlockTransform
                    AddDoor(brOK, atrs, seg)
                Else
                    Dim ress As PromptStatus = GetThirdPoint(brOK, c0, seg, atrs, Mid, Left, Right)
                    If ress <> PromptStatus.OK Then Exit While
                End If

            Else

                brOK = CType(br.Clone, BlockReference)
                brOK.Rotation = br00.Rotation
                brOK.Position = pt
                Dim rest As PromptStatus = GetSecondPoint(brOK, seg, pt)
                ' A cancel at the second point returns that status straight away, after disposing
                ' both references.
                If rest <> PromptStatus.OK Then brOK.Dispose() : br.Dispose() : Return rest

                If seg0.BlockName.Any("sổ", "so") Then
                    brOK.BlockTransform = br00.BlockTransform
                    AddDoor(brOK, atrs, seg)
                Else
                    Dim ress As PromptStatus = GetThirdPoint(brOK, c0, seg, atrs, Mid, Left, Right)
                    ' A cancel at the direction step only leaves the loop, so the function still
                    ' returns OK.
                    If ress <> PromptStatus.OK Then Exit While
                End If

            End If

        End If

        br00 = GetBrJig(br, seg0)
        ' After the first accepted point, later first-point prompts show a rubber band from the
        ' previous point.
        op2.UseBasePoint = Not firstLoop
        jigf = New JigFirstPoint(br00, seg0, walls, op2, Mid, Left, Right)

        res = ed.Drag(jigf)

    End While

    br.Dispose()
    Return PromptStatus.OK

End Function

''' <summary>
''' Applies seg0's sizes to a copy of _br0 through AddDoor, which appends it to the current space. A
''' copy is then taken, the appended reference is erased and the transaction is committed. The
''' caller gets an unappended reference that already carries the computed property values, for use
''' as jig geometry.
''' </summary>
Public Function GetBrJig(_br0 As BlockReference, seg0 As Mat_Bang_Dam.ItemSegment) As BlockReference
    Dim br As BlockReference = _br0.Clone
    Using tr As Transaction = Curs.StartTransaction(HostApplicationServices.WorkingDatabase)
        AddDoor(br, New List(Of AttributeReference), seg0)
        GetBrJig = CType(br.Clone, BlockReference)
        br.Erase(True)
        tr.Commit()
    End Using
End Function

Public Function GetSecondPoint(br As BlockReference, seg As Mat_Bang_Dam.ItemSegment, p As Point3d) As PromptStatus

    Dim pop As New JigPromptPointOptions(If(Defs.vie, vbLf & "Xác định điểm tiếp theo", vbLf & "Specify next point"))
    pop.BasePoint = p
    pop.UseBasePoint = True
    pop.Cursor = CursorType.RubberBand

    pop.UserInputControls = UserInputControls.Accept3dCoordinates
    pop.UserInputControls = pop.UserInputControls Or UserInputControls.NullResponseAccepted

    Dim br2Jig As BlockReference = GetBrJig(br, seg)
    Dim jig As New JigSecondPoint(br2Jig, pop)
    Dim res As PromptResult = AcApp.DocumentManager.MdiActiveDocument.Editor.Drag(jig)

    ' Rotate adds π to the jig's rotation and Mirror toggles mirroring. rEplace has no branch
    ' body, so it simply re-drags.
    While res.Status = PromptStatus.Keyword

        If res.StringResult = "rEplace" Then
        ElseIf res.StringResult = "Rotate" Then
            jig.Rotate += Math.PI
        ElseIf res.StringResult = "Mirror" Then
            jig.Mirror = Not jig.Mirror
        End If

        res = AcApp.DocumentManager.MdiActiveDocument.Editor.Drag(jig)
    End While

    If res.Status = PromptStatus.OK Then
        ' Only an OK result copies the preview's transform onto br. Any other status leaves br
        ' unchanged for the caller to dispose.
        br.BlockTransform = br2Jig.BlockTransform
    End If
    Return res.Status

End Function

Public Function GetThirdPoint(br As BlockReference, c0 As WallInfor, seg As Mat_Bang_Dam.ItemSegment,
                              atrs As List(Of AttributeReference), Optional _mid As Boolean = False,
                              Optional _left As Boolean = False, Optional _right As Boolean = False) As PromptStatus

    Dim ed As Editor = AcApp.DocumentManager.MdiActiveDocument.Editor
    Dim op2 As New JigPromptPointOptions(If(Defs.vie, vbLf & "Xác định hướng cửa", vbLf & "Specify end point"))
    op2.Cursor = CursorType.RubberBand

    op2.UserInputControls = UserInputControls.Accept3dCoordinates
    op2.UserInputControls = op2.UserInputControls Or UserInputControls.NullResponseAccepted

    Dim brclone As BlockReference = GetBrJig(br, seg)
    Dim jig As New JigThirdPoint(brclone, op2, seg, _mid, _left, _right)
    Dim res As PromptResult = ed.Drag(jig)

    ' Every keyword only restarts the drag, so the loop ends on the first non-keyword result.
    While res.Status = PromptStatus.Keyword

        If res.StringResult = "rEplace" Then
        ElseIf res.StringResult = "Rotate" Then
        ElseIf res.StringResult = "Mirror" Then
        End If

        res = ed.Drag(jig)
    End While

    ' The door is written only on OK, taking its placement from the preview the jig moved.
    If res.Status = PromptStatus.OK Then
        br.BlockTransform = brclone.BlockTransform
        AddDoor(br, atrs, seg)
    End If

    Return res.Status

End Function

''' <summary>
''' The reference is appended only if it has no ObjectId yet, so a reference already in the database
''' is updated in place. Ids is captured first and replaced only on append.
''' </summary>
Public Function AddDoor(br As BlockReference, atrs As List(Of AttributeReference), seg As Mat_Bang_Dam.ItemSegment) As ObjectId

    Dim Ids As ObjectId = br.ObjectId
    Dim db As Database = HostApplicationServices.WorkingDatabase

    Using tr = db.TransactionManager.StartTransaction
        Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

        If br.ObjectId.IsNull Then
            Ids = btr.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
        End If

        br.Property("Width", seg.B)
        ' For example, B = 900 gives Width 900 and Width50 450. T05 is set only for T above 1, so
        ' T = 200 gives 100.
        br.Property("Width50", 0.5 * seg.B)

        If seg.T > 1 Then br.Property("T05", 0.5 * seg.T)

        For Each atr As AttributeReference In atrs
            atr.TransformBy(br.BlockTransform)

            atr.IsMirroredInX = False
            If atr.TextString.Length < 2 Then
                atr.Rotation = 0
            End If

            ' The "?BlockRefId" placeholder becomes a field code holding this reference's
            ' ObjectId, so the attribute text can point to its own block.
            atr.TextString = atr.getTextWithFieldCodes.Replace("?BlockRefId",
                                        "%<\_ObjId " & br.ObjectId.OldIdPtr.ToString & ">%")
            br.AttributeCollection.AppendAttribute(atr)
            tr.AddNewlyCreatedDBObject(atr, True)
        Next

        seg.SaveTo(br)
        tr.Commit()
    End Using

    Return Ids
End Function

Public Function GetDoorDBS(seg As Mat_Bang_Dam.ItemSegment) As List(Of Entity)

    Dim list As New List(Of Entity)
    Dim db = Curs.Database, ed = AcApp.DocumentManager.MdiActiveDocument.Editor
    If String.IsNullOrEmpty(seg.BlockName) Then
        MsgBox("Không tồn tại block: " & seg.BlockName)
        Return list
    End If

    Dim id = Tbls.Search(db, seg.BlockName, Tbls.TBType.Block)
    If id.IsNull Then
        Khoi_Tao_sxcad()
        id = Tbls.Search(db, seg.BlockName, Tbls.TBType.Block)
    End If
    If id.IsNull Then
        MsgBox("Không Tìm thấy block trong thư viện: " & seg.BlockName)
        Return list
    End If

    Dim br As New BlockReference(Point3d.Origin, id)

    Using tr As Transaction = db.TransactionManager.StartTransaction
        Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
        btr.AppendEntity(br)
        tr.AddNewlyCreatedDBObject(br, True)

        br.Property("Width", seg.B)
        br.Property("Width50", 0.5 * seg.B)
        br.Property("Width25", 0.25 * seg.B)

        list = Mat_Bang_Dam.Curves.Explode(br).ToList(Of Entity)()
        ' Disposing the transaction without Commit discards the appended reference, so only the
        ' exploded entities, none of them added to the database, are returned.
        tr.Dispose()
    End Using

    Return list
End Function


End Module

End Namespace
