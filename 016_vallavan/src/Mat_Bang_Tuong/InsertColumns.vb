' Builds column objects from rectangles in the drawing. DrawColumn gets the rectangle from two
' picked corners, and ConvertColumn takes it from the bounding box of each selected polyline, then
' erases that outline. Both paths run the rectangle through ToColumnInfor, copy the name and
' prefix from the given segment, and pass the result to ColumnInforExtensions.GenerateColumns
' under a document lock. The prompt helpers store their last prompt status in the shared GetResult
' property, which callers read to tell a cancelled pick from a real one.
Imports System.Windows
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Tuong
Module InsertColumns
  Public Property GetResult As PromptStatus
  Public Function DrawColumn(ByVal seg As Mat_Bang_Dam.ItemSegment, Optional ByVal height As Double = 3600) As ObjectId
    Dim id As New ObjectId()
    Dim rect = GetRectangle(Curs.Editor, vbLf & "Specify first corner", vbLf & "Second corner")
    Dim c = ToColumnInfor(rect)
    If c IsNot Nothing Then
      c.Name = seg.Name
      c.Prefix = seg.Prefix
      ' This replaces the height that ToColumnInfor read from the text box, so the argument (3600
      ' by default) is the one used.
      c.Height = height
      Using Curs.Document.LockDocument
        ColumnInforExtensions.GenerateColumns(c, {c.Position})
      End Using
    End If
    Return id
  End Function
  Public Sub ConvertColumn(seg As Mat_Bang_Dam.ItemSegment)
    Dim plines = Mat_Bang_Dam.EDs.Select(Curs.Editor, 0, "*Polyline")
    If plines.Count = 0 Then Return
    Using Curs.Document.LockDocument
      Using oTrans = Curs.Start(Nothing)
        For Each id In plines
          Dim ent = TryCast(oTrans.GetObject(id, OpenMode.ForWrite, False, True), Curve)
          If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
          Dim r = ent.Bounds.Value
          Dim c = ToColumnInfor(r)
          If c IsNot Nothing Then
            c.Name = seg.Name
            c.Prefix = seg.Prefix
            ' The column is generated from a clone of the outline because the original is erased
            ' on the next line. All edits commit together after the loop.
            ColumnInforExtensions.GenerateColumns(c, TryCast(ent.Clone(), Curve), {c.Position})
            ent.Erase(True)
          End If
        Next
        oTrans.Commit()
      End Using
    End Using
  End Sub

  Public Function ToColumnInfor(ByVal rec As Extents3d) As ColumnInfor
    ' If either side is 10 units or less, the function returns Nothing, and both callers skip it.
    If rec.Height > 10 AndAlso rec.Width > 10 Then
      Dim c = New ColumnInfor() With {.B = rec.Width, .H = rec.Height, .Left = rec.Width * 0.5, .Bottom = rec.Height * 0.5, .Name = "C"}
      Dim ss0 = Mat_Bang_Dam.StringExtensions.SplitToDouble(MyCommands._TaoCKWPF.tbRongKhac.Text)
      ' An empty parsed list gives 0 from LastOrDefault. That case, a Nothing list and any last
      ' value under 100 all fall back to 3600.
      If ss0 Is Nothing OrElse ss0.LastOrDefault < 100 Then ss0 = New List(Of Double) From {3600}
      c.Height = ss0.LastOrDefault()
      c.Position = rec.MiddleCenter
      Return c
    Else
      Return Nothing
    End If
  End Function
  Public Function GetRectangle(ByVal ed As Editor, ByRef p1 As Point3d, ByRef p2 As Point3d, Optional ByVal mes1 As String = vbLf & "Specify first corner", Optional ByVal mes2 As String = vbLf & "Second corner") As Autodesk.AutoCAD.EditorInput.PromptStatus
    Dim tmp = ed.GetPoint(mes1)
    If tmp.Status <> PromptStatus.OK Then Return tmp.Status
    p1 = tmp.Value.ToWCS()
    tmp = ed.GetCorner(mes2, tmp.Value)
    If tmp.Status <> PromptStatus.OK Then Return tmp.Status
    p2 = tmp.Value.ToWCS()
    ' GetResult is set only when both picks succeed; a cancelled pick returns its status without
    ' updating it.
    GetResult = tmp.Status
    Return tmp.Status
  End Function
  Public Function GetRectangle(ByVal ed As Editor, Optional ByVal mes1 As String = vbLf & "Specify first corner", Optional ByVal mes2 As String = vbLf & "Second corner") As Extents3d
    Dim rect = New Extents3d()
    Dim p1, p2 As Point3d
    Dim op = New PromptPointOptions(mes1)
    op.AllowNone = True
    Dim res = ed.GetPoint(op)
    If res.Status <> PromptStatus.OK Then
      GetResult = res.Status
      Return rect
    End If
    p1 = res.Value.ToWCS()
    res = ed.GetCorner(mes2, res.Value)
    GetResult = res.Status
    If res.Status <> PromptStatus.OK Then Return rect
    p2 = res.Value.ToWCS()
    ' Seeding with p1 and then adding p2 orders the corners. For example, picks (100,50) then
    ' (0,0) give min (0,0) and max (100,50).
    rect = New Extents3d(p1, p1)
    rect.AddPoint(p2)
    Return rect
  End Function
  Public Function GetPointWCS(ByVal ed As Editor, ByVal mes As String, Optional ByVal allowNone As Boolean = True) As Point3d
    Dim op = New PromptPointOptions(mes)
    op.AllowNone = allowNone
    Dim res = ed.GetPoint(op)
    GetResult = res.Status
    ' Any non-OK status returns Origin. Since Origin is also a valid pick, callers must check
    ' GetResult.
    If res.Status <> PromptStatus.OK Then Return Point3d.Origin
    Return res.Value.ToWCS()
  End Function
End Module
End Namespace
