' Builds the AutoCAD palette set for walls and keeps its panels in step with the user's pick-first
' selection. The constructor loads five WPF panels held in shared MyCommands fields. It remembers
' visibility across document switches through a shared flag, and hands the selection handler to
' PaletteUtils. On each selection change the handler empties the selection lists of the two
' creation panels and reads the implied selection once. It then runs three passes over it: one
' loads the first wall into the wall shop panel, one loads a single selected member into the
' member panel, and one collects wall and member data from XData for the creation panels. The
' first two passes catch and log their own errors, so a failure there does not stop the passes
' after them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports vallavan.Mat_Bang_Dam.Curves
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Shop_Tuong
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Namespace Mat_Bang_Tuong
#Region "Palette cho tuong"
    Public Class WallPaletteSet
        Inherits PaletteSet

        ' 1. Khai báo biến giữ trạng thái
        Private Shared wasVisible As Boolean = False

        ' 2. The panel of KLT_SXCAD and TUONG_SXCAD: tab 0 walls, 1 other members, 2 wall shop
        ' drawing (TUONG_SXCAD opens it), 3 members (MoTabCauKien), 4 settings.
        Sub New()
            MyBase.New("Tường")
            AddVisual("Tạo tường", MyCommands._TaoTuongWPF)
            AddVisual("Cấu kiện khác", MyCommands._TaoCKWPF)
            AddVisual("Shop tường", MyCommands._ShopTuongWPF)
            AddVisual("Cấu kiện", MyCommands._CauKienWPF)
            AddVisual("Cài đặt", MyCommands._CaiDatShopTuongWPF)
            ' wasVisible is Shared, so the visibility stored when one document loses focus is the
            ' value restored when the next document gains it.
            AddHandler Core.Application.DocumentManager.DocumentToBeDeactivated, Sub(s, e) wasVisible = Visible
            ' When the activated document is Nothing the palette is hidden whatever wasVisible
            ' holds.
            AddHandler Core.Application.DocumentManager.DocumentActivated, Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible
            PaletteUtils.OnImpliedSelection(AddressOf Doc_ImpliedSelectionChanged)
        End Sub

        ' ===========================================================================
        ' 3. Hàm xử lý sự kiện (Code to update selection)
        ' ===========================================================================

        Private Shared Sub Doc_ImpliedSelectionChanged(sender As Object, e As EventArgs)
            Dim doc As Document = TryCast(sender, Document)

            ' Nếu không có tài liệu, thoát ngay
            Try
                ' The document comes from the event sender; a sender that is not a Document ends
                ' the handler before any panel state is touched.
                If doc Is Nothing Then Return

                ' ---------------------------------------------------------
                ' LOGIC 1: Xác định đối tượng đang chọn
                ' ---------------------------------------------------------
                MyCommands._TaoTuongWPF.SelectedSet = New List(Of ObjectId)
                MyCommands._TaoTuongWPF.ItemSelectedSet = New List(Of ObjectId)
                MyCommands._TaoCKWPF.SelectedSet = New List(Of ObjectId)
                MyCommands._TaoCKWPF.ItemSelectedSet = New List(Of ObjectId)
                Dim selRes As PromptSelectionResult = Nothing

                Try

                    ' SelectImplied can throw an AutoCAD runtime exception; it is logged and
                    ' selRes stays Nothing, which makes the first two passes fall through to
                    ' cancelling their edit modes and the third pass do nothing.
                    selRes = doc.Editor.SelectImplied()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ex.Message, "")
                End Try

                Try
                    If MyCommands._ShopTuongWPF IsNot Nothing Then
                        ' 3. Logic chính

                        Dim foundWall As Boolean = False
                        ' The shop panel reacts only to a selection of 1 to 19 objects; an empty
                        ' or larger selection, say 25 objects, goes straight to HuyDangSua below.
                        If selRes IsNot Nothing AndAlso selRes.Status = PromptStatus.OK AndAlso selRes.Value.Count > 0 AndAlso selRes.Value.Count < 20 Then
                            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                                For Each itemId As ObjectId In selRes.Value.GetObjectIds()

                                    Dim ent As Entity = TryCast(tr.GetObject(itemId, OpenMode.ForRead), Entity)
                                    If ent IsNot Nothing Then
                                        Dim settings = WallSettings.Current
                                        ' Doors and door tags are skipped by layer name, ignoring
                                        ' case, so selecting a door together with its wall still
                                        ' loads the wall. An object that is not an Entity skips
                                        ' this check and is still resolved.
                                        If String.Equals(ent.Layer, settings.DoorLayer, StringComparison.OrdinalIgnoreCase) OrElse
                                       String.Equals(ent.Layer, settings.TagDoorLayer, StringComparison.OrdinalIgnoreCase) Then
                                            Continue For
                                        End If
                                    End If

                                    ' ResolveCenterlineId maps the picked object to a wall
                                    ' centerline; a null id means the object belongs to no wall
                                    ' and the loop moves on.
                                    Dim cId = WallEngine.ResolveCenterlineId(doc.Database, tr, itemId)
                                    If Not cId.IsNull Then
                                        ' Tìm thấy tường: Đọc dữ liệu và đưa lên giao diện

                                        Dim data = WallEngine.ReadWallData(tr, cId)
                                        If data IsNot Nothing Then
                                            MyCommands._ShopTuongWPF.LoadWallToUI(cId, data)
                                            foundWall = True
                                            Exit For ' Tìm thấy rồi thì dừng vòng lặp (lấy cái đầu tiên)
                                        End If
                                    End If
                                Next
                                tr.Commit()
                            End Using
                        End If
                        If foundWall = False Then
                            ' 4. Nếu không tìm thấy tường -> Hủy chế độ sửa
                            MyCommands._ShopTuongWPF.HuyDangSua()
                        End If
                    End If
                Catch ex As System.Exception
                    ' Errors in this pass are logged with full detail and swallowed so the member
                    ' pass below still runs.
                    WriteLine("TUONG Doc_ImpliedSelectionChanged: " & ex.ToString, "")
                End Try

                ' ---------------------------------------------------------
                Try
                    If MyCommands._CauKienWPF IsNot Nothing Then
                        ' 3. Logic chính

                        Dim foundCK As Boolean = False
                        ' Chỉ xử lý nếu chọn chính xác 1 đối tượng
                        If selRes IsNot Nothing AndAlso selRes.Status = PromptStatus.OK AndAlso selRes.Value.Count = 1 Then
                            Using tr As Transaction = Curs.Start(Nothing)
                                Dim objId As ObjectId = selRes.Value.GetObjectIds()(0)
                                ' Đọc dữ liệu kỹ thuật (Kích thước, thông số DRW/SLD...)
                                Dim entId As ObjectId = CauKienEngine.LanVeCauKien(HostApplicationServices.WorkingDatabase, tr, objId)

                                ' LanVeCauKien resolves the picked object against the working
                                ' database rather than doc.Database; a null id means no member was
                                ' found and leads to HuyDangSuaCK.
                                If Not entId.IsNull Then
                                    Dim dataRead = CauKienEngine.DocData(tr, entId)
                                    Dim ent As Entity = TryCast(tr.GetObject(entId, OpenMode.ForRead), Entity)
                                    ' Both the data and the entity must be readable before the
                                    ' panel is loaded; the entity's layer is passed along with the
                                    ' data.
                                    If dataRead IsNot Nothing AndAlso ent IsNot Nothing Then
                                        MyCommands._CauKienWPF.LoadCauKienToUI(entId, dataRead, ent.Layer)
                                        foundCK = True
                                    End If
                                End If
                                tr.Commit()
                            End Using
                        End If
                        If foundCK = False Then
                            ' 4. Nếu không tìm thấy cấu kiện -> Hủy chế độ sửa
                            MyCommands._CauKienWPF.HuyDangSuaCK()
                        End If
                    End If
                Catch ex As System.Exception
                    WriteLine("TUONG Doc_ImpliedSelectionChanged: " & ex.ToString, "")
                End Try

                ' ---------------------------------------------------------
                Dim walllist As New List(Of WallInfor)
                Dim itemlist As New List(Of ItemSegment)
                ' The third pass accepts up to 99 objects and sorts each by the XData applications
                ' it carries; an object carrying more than one of them can be added to the lists
                ' more than once.
                If selRes IsNot Nothing AndAlso selRes.Status = PromptStatus.OK Then
                    If selRes.Value.Count < 100 Then
                        Dim selectedObjects As SelectionSet = selRes.Value
                        Using tr As Transaction = Curs.Start(Nothing)
                            Dim IDAr2() As ObjectId = selectedObjects.GetObjectIds
                            For Each objId In IDAr2
                                Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                                ' WallInfor is read for every object, but it is used only when the
                                ' object carries vallaVan.MBT.BEA XData.
                                Dim infow As WallInfor = WallInfor.ReadFrom(ent)
                                Dim curve As Curve = TryCast(ent, Curve)
                                Dim dims As RotatedDimension = TryCast(ent, RotatedDimension)

                                Dim rb As ResultBuffer = ent.GetXDataForApplication("vallaVan.MBT.BEA")
                                If rb IsNot Nothing Then
                                    ' Under that application a rotated dimension counts as a wall
                                    ' and any other entity as a member segment; in both cases an H
                                    ' of 1 or less, such as 0, means no usable data and the object
                                    ' is ignored.
                                    If dims IsNot Nothing Then
                                        If infow.H > 1 Then
                                            MyCommands._TaoTuongWPF.SelectedSet.Add(objId)
                                            walllist.Add(infow)
                                        End If
                                    Else
                                        If infow.H > 1 Then
                                            Dim item = New Mat_Bang_Dam.ItemSegment With {.B = infow.B, .Name = infow.Name, .H = infow.H, .Prefix = infow.Prefix}
                                            ' Endpoints and length are copied only when curve.IsNN
                                            ' holds; otherwise the segment keeps its default
                                            ' geometry.
                                            If curve.IsNN Then
                                                item.P01 = curve.StartPoint
                                                item.P02 = curve.EndPoint
                                                item.L = Curves.Length(curve)
                                            End If
                                            itemlist.Add(item)
                                            MyCommands._TaoCKWPF.ItemSelectedSet.Add(objId)
                                        End If
                                    End If
                                End If
                                Dim rblistNC As ResultBuffer = ent.GetXDataForApplication("sxCAD.ItemSegment")
                                If rblistNC IsNot Nothing Then
                                    Dim item As ItemSegment = ItemSegment.ReadFrom(ent)
                                    ' A segment counts when any of B, H or T exceeds 1, so a
                                    ' segment with B = 0, H = 0, T = 200 is still kept.
                                    If item.B > 1 OrElse item.H > 1 OrElse item.T > 1 Then
                                        MyCommands._TaoCKWPF.ItemSelectedSet.Add(objId)
                                        itemlist.Add(item)
                                    End If
                                End If
                                Dim rbcolumn As ResultBuffer = ent.GetXDataForApplication("MIVELIA.VHH.COL")
                                If rbcolumn IsNot Nothing Then
                                    ' Column data is built from a curve, so a column-tagged entity
                                    ' that is not a Curve is skipped; this is the last check in
                                    ' the loop, so Continue For drops nothing else.
                                    If curve Is Nothing Then Continue For
                                    Dim col As New ColumnInfor(curve)
                                    If col.B > 1 OrElse col.H > 1 Then
                                        MyCommands._TaoCKWPF.ItemSelectedSet.Add(objId)
                                        ' The mapping is crosswise: the column's Height goes into
                                        ' the segment's H and the column's H into its length L.
                                        itemlist.Add(New Mat_Bang_Dam.ItemSegment With {.B = col.B, .H = col.Height, .L = col.H, .ItemSegmentType = ItemSegmentType.Column, .Name = col.Name, .Prefix = col.Prefix})
                                    End If
                                End If
                            Next
                            tr.Commit()
                        End Using
                        If walllist.Count > 0 OrElse itemlist.Count > 0 Then

                            ' Cautao_tuong_cmd is called when the wall creation panel does not
                            ' exist yet, before any data is pushed into it.
                            If MyCommands._TaoTuongWPF Is Nothing Then
                                MyCommands.Cautao_tuong_cmd()
                            End If
                            ' Only the first collected wall and the first collected item reach the
                            ' panels; the full id lists stay in SelectedSet and ItemSelectedSet.
                            If walllist.Count > 0 Then
                                MyCommands._TaoTuongWPF.ReadSteel(walllist.FirstOrDefault)
                            End If
                            If itemlist.Count > 0 Then
                                MyCommands._TaoCKWPF.ReadSteel(itemlist.FirstOrDefault)
                            End If
                        End If
                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The outer handler catches only AutoCAD runtime exceptions and logs them in the
                ' same format as the inner passes.
                WriteLine("TUONG Doc_ImpliedSelectionChanged: " & ex.ToString, "")
            End Try
        End Sub

    End Class


#End Region
End Namespace
