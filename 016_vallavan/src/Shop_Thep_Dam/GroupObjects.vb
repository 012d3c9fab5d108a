' Copies database objects out by their ids inside one transaction, and splits lists of curves into
' groups. GroupByDist grows each group from a seed curve: a curve joins when its bounding box,
' widened by mindist, meets the widened box of the group so far, and the box is rebuilt until
' nothing more joins. GroupByDirection pairs each free curve with its nearest neighbour more than
' 10 units away, draws a long line through both, and keeps the curves lying alike relative to that
' line as a group when there are more than three.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam


Namespace Shop_Thep_Dam
Partial Public Module GroupObjects
    ''' <summary>
    ''' Clone các đối tượng theo danh sách ObjectId
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="ids">Danh sách ObjectId</param>
    ''' <param name="predicate">Điều kiện lọc</param>
    ''' <returns>Danh sách đối tượng</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Clone(Of T As DBObject)(ids As IEnumerable(Of ObjectId), Optional predicate As Func(Of T, Boolean) = Nothing) As List(Of T)
        ' The transaction is started from the first id's database, so an empty sequence has to
        ' return before that.
        If ids.Count = 0 Then Return New List(Of T)

        Dim res As New List(Of T)
        Using tr = ids.FirstOrDefault.Database.TransactionManager.StartTransaction()
            res = MIVELIA_Clone.MIVELIA.Clone(Of T)(ids, tr, predicate)
            tr.Commit()
        End Using

        Return If(predicate Is Nothing, res, res.Where(predicate).ToList())
    End Function

    ''' <summary>
    ''' Nhóm các đối tượng theo ngưỡng cách gần nhau
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="cvs">Danh sách đối tượng</param>
    ''' <param name="mindist">Ngưỡng cách gần nhau</param>
    ''' <returns>Nhóm của các đối tượng</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GroupByDist(Of T As Curve)(cvs As List(Of T), Optional mindist As Double = 500) As List(Of List(Of T))
        Dim groupObjects As New List(Of List(Of T))
        ' A curve placed in one group is never looked at again, so no curve appears in two groups.
        Dim done As New HashSet(Of T)
        For Each item In cvs
            If done.Contains(item) Then Continue For

            Dim currGroup As New List(Of T) From {item}
            done.Add(item)

            ' Bounds.Value throws when a curve has no bounds.
            Dim exOffset = item.Bounds.Value.GetOffset(mindist)
            Dim nears As List(Of T) = cvs.Where(Function(x) Not done.Contains(x) AndAlso x.Bounds.Value.GetOffset(mindist).IsNear(exOffset)).ToList()
            Do While nears.Any
                done.UnionWith(nears)
                currGroup.AddRange(nears)
                ' With mindist 500, A spanning x 0–100 and B spanning x 900–1000 widen to
                ' -500..600 and 400..1500, which overlap, so B joins; the next round then tests
                ' against the widened box of A and B together, -500..1500.
                exOffset = currGroup.GetExtentsAll.GetOffset(mindist)
                nears = cvs.Where(Function(x) Not done.Contains(x) AndAlso x.Bounds.Value.GetOffset(mindist).IsNear(exOffset)).ToList()
            Loop
            If currGroup.Any Then groupObjects.Add(currGroup)
        Next

        Return groupObjects
    End Function
    Public Function GroupByDirection(Of T As Curve)(cvs As List(Of T), Optional mindist As Double = 500) As Dictionary(Of Line, List(Of T))
        Dim groupObjects As New Dictionary(Of Line, List(Of T))
        Dim done As New List(Of T)
        For Each obj In cvs
            Dim item = obj
            If done.Contains(item) Then Continue For
            done.Add(item)
            ' Except(done) leaves out the seed and every curve already grouped, and the 10-unit
            ' floor skips curves whose centres almost coincide with the seed's.
            Dim newItem = cvs.Except(done).OrderBy(Function(x) x.MiddleCenter.Dist2d(item.MiddleCenter)).
                FirstOrDefault(Function(x) x.MiddleCenter.Dist2d(item.MiddleCenter) > 10)
            If newItem Is Nothing Then Continue For
            Dim dirn = (newItem.MiddleCenter - item.MiddleCenter).GetNormal
            ' Stretching 10000000 units each way lets this segment stand in for an unbounded line
            ' through both centres.
            Dim linedir = New Line(item.MiddleCenter - dirn * 10000000, item.MiddleCenter + dirn * 10000000)
            Dim distDir = item.MiddleCenter.MinDist(linedir, True)

            Dim currGroup = cvs.Except(done).Where(Function(x) x.MiddleCenter.MinDist(linedir, False).Eq(distDir, mindist)).ToList()
            currGroup.Add(item)
            Dim pt = InsertSteelBlocks2.GetLowerLeft(linedir.StartPoint, linedir.EndPoint)
            currGroup = currGroup.OrderBy(Function(x) x.MiddleCenter.Dist2d(pt)).ToList
            ' Groups of three or fewer are dropped and their line disposed; only the seed stays
            ' marked as done.
            If currGroup.Count > 3 Then
                ' The line is cut back to run from the first to the last member's centre in the
                ' sorted order.
                linedir.StartPoint = currGroup.FirstOrDefault.MiddleCenter
                linedir.EndPoint = currGroup.LastOrDefault.MiddleCenter
                done.AddRange(currGroup)
                groupObjects.Add(linedir, currGroup)
            Else
                linedir.Dispose()
            End If
        Next

        Return groupObjects
    End Function


End Module
End Namespace
