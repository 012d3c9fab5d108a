' Draws, erases, shows and hides connector lines that link drawing items to the objects and points
' stored in their xdata under Xname. ShowObjects reads each item's xdata, where entry 1 holds the
' segment type and later entries hold targets. It adds a tagged Line from the item's lower-left
' bounds corner to each target. HideObjects later finds those tagged lines and erases them. LayOn
' and LayOff toggle visibility on the ItemSegment.Layers layers, and LayOff keeps anything
' carrying Xname xdata visible.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Mat_Bang_Tuong
Module ShowHideItemsMdls
  Public Const Xname As String = "vallaVan.MBT.Connect"
  Public Const Layer As String = "vallaVan.MBT.ConnectLine"

  ''' <summary>
  ''' Deletes every connector line on an item layer or the connector layer, that is every line that
  ''' carries xdata under Xname with the segment type Other.
  ''' </summary>
  Friend Sub HideObjects()
    Dim layers = Mat_Bang_Dam.ItemSegment.Layers.Values.ToList()
    layers.Add(Layer)
    ' The filter keeps LINE entities (code 0) on any of the comma-joined layers (code 8) that have
    ' xdata (code -3) for application Xname (code 1001).
    Dim cons = Mat_Bang_Dam.EDs.SelectAll(EDs.ED, 0, "LINE", 8, String.Join(",", layers), -3, 1001, Xname)
    If cons.Count = 0 Then Return
    Using Curs.Document.LockDocument
      Using oTrans = Curs.Start(Nothing)
        For Each id As ObjectId In cons
          Dim ent = TryCast(oTrans.GetObject(id, OpenMode.ForWrite, False, True), Entity)
          ' Index 1 is the first value after the application name. ShowObjects writes Other there,
          ' so tagged entities with any other type stay.
          If ent.IsNN AndAlso Convert.ToString(Mat_Bang_Dam.Xdatas.Nth(ent, 1, Xname)) = Mat_Bang_Dam.ItemSegmentType.Other.ToString Then
            ent.Erase()
          End If
        Next
        oTrans.Commit()
      End Using
    End Using
  End Sub

  Public Sub LayOn()
    Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
    Using Curs.Document.LockDocument
      Dim ids_layer = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor, 0, "*", 8, String.Join(",", Mat_Bang_Dam.ItemSegment.Layers.Values))
      If ids_layer.Count = 0 Then Return
      Using oTrans = Curs.Start(Nothing)
        For Each id In ids_layer
          Dim ent = TryCast(oTrans.GetObject(id, OpenMode.ForWrite, False, True), Entity)
          ' This undoes LayOff for every entity on the item layers, whether or not it carries
          ' Xname xdata.
          If ent.IsNN() Then ent.Visible = True
        Next
        oTrans.Commit()
      End Using
    End Using
  End Sub

  Public Sub LayOff(ByVal ids0 As List(Of ObjectId))
    Dim db = HostApplicationServices.WorkingDatabase
    Using Curs.Document.LockDocument
      Using oTrans = Curs.Start(Nothing)
        Dim Layers As New List(Of String)
        For Each item In ids0
          Dim ent = TryCast(oTrans.GetObject(item, OpenMode.ForRead), Entity)
          If ent.IsNN Then
            ' Only layers from the item segment mapping are collected. A repeated layer only
            ' appears twice in the filter string.
            If Mat_Bang_Dam.ItemSegment.Layers.Values.Contains(ent.Layer) Then
              Layers.Add(ent.Layer)
            End If
          End If
        Next
        Dim ids_layer = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor, 0, "*", 8, String.Join(",", Layers))
        ' Returning here disposes the transaction without committing, and nothing has been changed
        ' yet.
        If ids_layer.Count = 0 Then Return
        For Each id In ids_layer
          Dim ent = TryCast(oTrans.GetObject(id, OpenMode.ForWrite, False, True), Entity)
          ' Entities with Xname xdata, such as connector lines and linked items, stay visible.
          If ent.IsNN AndAlso ent.GetXDataForApplication(Xname) Is Nothing Then
            ent.Visible = False
          End If
        Next
        oTrans.Commit()
      End Using
      ' Clears the pickfirst set so the hidden objects are no longer selected.
      Curs.Editor.SetImpliedSelection(New ObjectId() {})
    End Using
  End Sub

  Public Sub ShowObjects(ByVal ids As List(Of ObjectId))
    Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
    Using Curs.Document.LockDocument
      Using oTrans = Curs.Start(Nothing)
        ' Current space is opened for write because each new connector line is appended to it.
        Dim oBTR = DirectCast(oTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
        For Each id In ids
          Dim mCurve = TryCast(oTrans.GetObject(id, OpenMode.ForRead), Entity)
          If mCurve.IsNN AndAlso mCurve.Bounds.HasValue AndAlso mCurve.GetXDataForApplication(Xname).IsNN Then
            Dim ids2 = GetXdataIDs(mCurve, 2, Xname)
            ' ToEnum is given Other as its fallback type.
            Dim segType = Mat_Bang_Dam.Xdatas.Nth(mCurve, 1, Xname).ToString().ToEnum(Mat_Bang_Dam.ItemSegmentType.Other)
            For Each its In ids2
              Dim id2 = CType(its, ObjectId)
              Dim ent = TryCast(oTrans.GetObject(id2, OpenMode.ForRead), Entity)
              If ent.IsNN AndAlso ent.Bounds.HasValue Then
                Dim pt = ent.MiddleCenter
                Dim cur = TryCast(ent, Curve)
                ' Curves connect at their midpoint, and other entities connect at the centre of
                ' their bounds.
                If cur.IsNN Then pt = cur.MidPoint()
                Dim conLine = New Line(mCurve.Bounds.Value.MinPoint, pt)
                ' If the segment type has no mapped layer, the line goes on the shared connector
                ' layer.
                If Mat_Bang_Dam.ItemSegment.Layers.ContainsKey(segType) Then
                  Tbls.SetLayer(conLine, Mat_Bang_Dam.ItemSegment.Layers(segType))
                Else
                  Tbls.SetLayer(conLine, Layer)
                End If
                ' The line records type Other, its source and its target, and HideObjects matches
                ' that Other at index 1.
                Xdatas.AddXdata(conLine, Xname, Mat_Bang_Dam.ItemSegmentType.Other.ToString, id, id2)
                conLine.ToDatabase(oTrans, oBTR)
              End If
            Next
            Dim lst = GetPoints(mCurve, 2, Xname)
            For Each pt In lst
              Dim conLine = New Line(mCurve.Bounds.Value.MinPoint, pt)
              If Mat_Bang_Dam.ItemSegment.Layers.ContainsKey(segType) Then
                Tbls.SetLayer(conLine, Mat_Bang_Dam.ItemSegment.Layers(segType))
              Else
                Tbls.SetLayer(conLine, Layer)
              End If
              Xdatas.AddXdata(conLine, Xname, Mat_Bang_Dam.ItemSegmentType.Other.ToString, id, pt)
              conLine.ToDatabase(oTrans, oBTR)
            Next
          End If
        Next
        oTrans.Commit()
      End Using
    End Using
  End Sub

  Public Function GetXdataIDs(ByVal db As DBObject, Optional ByVal nth As Integer = 0, Optional ByVal appname As String = "") As ObjectIdCollection
    Dim ids = New ObjectIdCollection()
    ' A null or empty appname reads all of the object's xdata. Otherwise only that application's
    ' buffer is read, and its first entry is the application name.
    Dim rb = If([Object].Equals(appname, DirectCast(Nothing, Object)) OrElse [Object].Equals(appname, ""), db.XData, db.GetXDataForApplication(appname))
    If (rb IsNot Nothing) Then
      Dim tvs = rb.AsArray()
      For i = nth To tvs.Length - 1
        ' Each value is turned into an ObjectId through its string form and kept only when the
        ' result is not ObjectId.Null.
        Dim id = tvs(i).Value.ToString().GetObjectId(Nothing)
        If id <> ObjectId.Null Then ids.Add(id)
      Next
    End If
    Return ids
  End Function

  Public Function GetPoints(ByVal db As DBObject, Optional ByVal nth As Integer = 0, Optional ByVal appname As String = "") As List(Of Point3d)
    Dim lst = New List(Of Point3d)
    Dim rb = If([Object].Equals(appname, DirectCast(Nothing, Object)) OrElse [Object].Equals(appname, ""), db.XData, db.GetXDataForApplication(appname))
    If (rb IsNot Nothing) Then
      Dim tvs = rb.AsArray()
      For i = nth To tvs.Length - 1
        ' Only entries with type code 1010, the xdata 3D point code, are collected.
        If tvs(i).TypeCode = 1010 Then lst.Add(CType(tvs(i).Value, Point3d))
      Next
    End If
    Return lst
  End Function
End Module
End Namespace
