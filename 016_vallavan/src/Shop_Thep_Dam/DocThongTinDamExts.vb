' Reads one beam from the user's selection in the active drawing. It selects lines, polylines and
' arcs on the configured layers and keeps the curves on the profile layers. It then groups those
' curves by distance and builds a DamBT from the first group. If no group forms, it asks for load
' regions and returns the one whose centre lies nearest the selection's centre. When xacdinhgoi is
' True, the user first picks rectangles that mark supports, and all of this runs under one
' document lock and transaction.
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Aced = Autodesk.AutoCAD.EditorInput
Imports Actt = Autodesk.AutoCAD.DatabaseServices.TypedValue

Namespace Shop_Thep_Dam
Module DocThongTinDamExts
  Public Function GetDamBT(xacdinhgoi As Boolean) As DamBT
    ' A MaxSteel below 1 defaults to 11.7, which the next step turns into 11700.
    If CutSteelJig.MaxSteel < 1 Then CutSteelJig.MaxSteel = 11.7
    ' Values up to 12 are taken as metres and scaled to millimetres, so 11.7 becomes 11700. Larger
    ' values are left as they are.
    If CutSteelJig.MaxSteel <= 12 Then CutSteelJig.MaxSteel *= 1000

    Dim doc = Acap.DocumentManager.MdiActiveDocument
    Dim db = doc.Database
    Dim ed = doc.Editor

    Using doc.LockDocument
      Tbls.InitContents()
      Tbls.AddLayer(db, LA_DEF(), False, 8, "CONTINUOUS", False)

      Dim lyprofiles = Defs.LayerProfiles.Values.Select(Function(x) x(0)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList
      Dim lyprofile_t = Defs.LayerProfiles.Values.Select(Function(x) x(1)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList

      ' Group code 0 limits the entity types, and code 8 limits layers to the comma-joined names
      ' from the UI fields and the configured layer lists.
      Dim r = ed.GetSelection(New Aced.SelectionFilter({
        New Actt(0, "LINE,LWPOLYLINE,ARC"),
        New Actt(8, String.Join(",",
                             MyCommands._ShopThepWPF.LayerBT.Text,
                             MyCommands._ShopThepWPF.LayerSteel.Text,
                             MyCommands._ShopThepWPF.LayerText.Text,
                             MyCommands._ShopThepWPF.LayerGhiChu.Text) & "," &
                      String.Join(",", Defs.LayerBT) & "," &
                      String.Join(",", Defs.LayerST) & "," &
                      String.Join(",", Defs.LayerTxts) & "," &
                      String.Join(",", Defs.LayerBT) & "," &
                      String.Join(",", Defs.LayerGC) & "," &
                      String.Join(",", Defs.LayerSH))}))
      ' A cancelled or failed selection returns Nothing before any transaction is opened.
      If r.Status <> Aced.PromptStatus.OK Then Return Nothing

      Dim sy_ids = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor,
                New Object() {0, "Circle,TEXT,DIM*",
                 8, LA_DIM() & "," & LA_TEXT() & "," & LA_KHAC(),
                 -3, 1001, "MIVELIA.TTH.NOTE"})

      Using tr = Curs.Start(Nothing)
        Dim b_ent As Adb.BlockTableRecord = tr.GetObject(db.CurrentSpaceId, Adb.OpenMode.ForWrite)

        Dim ls As New List(Of Adb.Entity)
        For Each sl_id In r.Value.GetObjectIds
          ' Erased objects are not opened, but objects on locked layers are forced open. Null
          ' entities and entities without bounds are left out of ls, so they affect neither the
          ' curves nor the extents.
          Dim ent As Adb.Entity = tr.GetObject(sl_id, Adb.OpenMode.ForWrite, False, True)
          If ent Is Nothing Then Continue For
          If Not ent.Bounds.HasValue Then Continue For
          ls.Add(ent)
        Next

        'lấy extend và các đường
        Dim ds_curves = Mat_Bang_Dam.DBObjectCollections.ToList(Of Adb.Curve)(ls, Nothing)
        ' Only curves whose layer matches the first entry of some layer profile count as beam
        ' lines.
        Dim lines = ds_curves _
          .Where(Function(x) lyprofiles.Any(Function(a) Mat_Bang_Dam.Maths.Eq(a, x.Layer))).ToList
        ' These extents cover every kept entity, not just the profile lines, and their centre is
        ' the reference point for the fallback below.
        Dim exts = Tao_Thep.DBObjectCollectionExtensions.GetExtents(ls)
        'tìm dầm chính
        Dim len = CutSteelJig.MaxGoi * 0.5
        Dim dambt As DamBT = Nothing
        Dim ls_object = GroupObjects.GroupByDist(lines, len)
        If ls_object.Count > 0 Then 'nhóm thành công
          Dim daucots As List(Of Goi) = Nothing
          If xacdinhgoi Then
            daucots = New List(Of Goi)
            Dim rect = Mat_Bang_Tuong.InsertColumns.GetRectangle(ed, vbLf & "Specify first corner", vbLf & "Second corner")
            ' Each rectangle wider than 1 becomes a Goi whose Length is that width. A pick of
            ' width 1 or less ends the loop.
            While Mat_Bang_Dam.GeometryExtensions.Width(rect) > 1 'kiểm tra xem có đang chọn được hay không?
              daucots.Add(New Goi With {.Extents = rect, .Length = Mat_Bang_Dam.GeometryExtensions.Width(rect)})
              rect = Mat_Bang_Tuong.InsertColumns.GetRectangle(ed, vbLf & "Specify first corner", vbLf & "Second corner")
            End While
          End If
          ' Only the first group is used, and daucots stays Nothing when supports are not
          ' requested.
          dambt = DamBT.Create(ls_object(0), len, daucots)
        Else 'chọn các miền chịu lực
          Dim dambts = GetMienChiuLucs(ed, Nothing)
          Dim mcl = dambts.Count = 0
          If mcl Then Return Nothing
          ' The region with the smallest 2D distance between its extents centre and the
          ' selection's centre wins.
          dambt = If(dambts.IsNN AndAlso dambts.Count > 0, dambts.OrderBy(Function(x) Mat_Bang_Dam.Coords.Dist2d(Mat_Bang_Dam.GeometryExtensions.MiddleCenter(exts), Mat_Bang_Dam.GeometryExtensions.MiddleCenter(x.Extents))).FirstOrDefault, Nothing)
        End If
        Return dambt
      End Using
    End Using
  End Function
End Module
End Namespace
