Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Document = Autodesk.AutoCAD.ApplicationServices.Document
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Tao_Thep
Namespace Tao_Thep
''' <summary>
''' Prompts on the active document. On cancel each function returns an empty string or an empty
''' collection.
''' </summary>
Module Gets
    ''' <summary>
    '''Hàm chọn đối tuợng AttributeReference từ bàn phím
    ''' </summary>
    Public Function GetAttribute(Optional ByVal vie As Boolean = False) As String
        Dim str_attribute As String = ""
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim pneo As PromptNestedEntityOptions
        ' A nested pick can reach an attribute inside a block reference, not only the reference
        ' itself.
        pneo = New PromptNestedEntityOptions(If(vie, vbLf + "Lựa chọn đối tượng", vbLf + "Select an entity:"))
        ' Prompts again while the pick yields no tag, either because it is not an attribute or
        ' because its Tag is empty. Any status other than OK leaves the loop with "".
        Do
            Dim pner As PromptNestedEntityResult = ed.GetNestedEntity(pneo)
            If pner.Status = PromptStatus.OK Then ' nguoi dung chi mot cai gi do
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim Entt As AttributeReference = TryCast(tr.GetObject(pner.ObjectId, OpenMode.ForRead), AttributeReference)
                    If Not Entt Is Nothing Then
                        str_attribute = Entt.Tag
                    End If
                    tr.Commit()
                End Using
                If str_attribute = "" Then
                    Continue Do
                End If
            End If
            Exit Do
        Loop
        Return str_attribute
    End Function

    ''' <summary>
    ''' Lấy giá trị Text
    ''' </summary>
    Public Function GetText(Optional ByVal vie As Boolean = False) As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo = New PromptEntityOptions(If(vie, vbLf + "Lựa chọn đối tượng", vbLf + "Select an entity:"))
        ' The reject message has to be set before AddAllowedClass.
        peo.SetRejectMessage(If(vie, "Chỉ sử dụng Text", "Using Text only"))
        ' False lets classes derived from DBText through as well. MText is rejected.
        peo.AddAllowedClass(GetType(DBText), False)
        Dim per = ed.GetEntity(peo)
        If per.Status = PromptStatus.OK Then ' nguoi dung chi mot cai gi do
            Return Textstring(per.ObjectId, Nothing)
        End If
        Return ""
    End Function

    Public Function GetText(ByVal message As String, ByVal reject As String) As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo = New PromptEntityOptions(message)
        peo.SetRejectMessage(reject)
        peo.AddAllowedClass(GetType(DBText), False)
        Dim per = ed.GetEntity(peo)
        If per.Status = PromptStatus.OK Then ' nguoi dung chi mot cai gi do
            Return Textstring(per.ObjectId, Nothing)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Lấy tên Layer với choice đối tượng trước, sau đó lấy Layer ->để ListViewLayer.SelectedIndex sẽ chọn trúng Layer đag có trên ListViewLayer
    ''' </summary>
    Public Function GetLayerName(Optional ByVal vie As Boolean = False) As String
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim str_layer As String = ""
        ' A nested pick returns the layer of the entity inside a block, which can differ from the
        ' layer of the block reference.
        Dim per = ed.GetNestedEntity(If(vie, vbLf + "Chọn đối tượng để lấy layer", vbLf + "Select object to get Layer"))
        If per.Status = PromptStatus.OK Then ' nguoi dung chi mot cai gi do
            Using ta = db.TransactionManager.StartTransaction
                Dim ent As Entity = TryCast(ta.GetObject(per.ObjectId, OpenMode.ForRead), Entity)
                If Not ent Is Nothing Then
                    str_layer = ent.Layer
                End If
                ta.Commit()
            End Using
        End If
        Return str_layer
    End Function

    ''' <summary>
    ''' hàm trả về ObjectIdCollection  các  Entity không nằm trên layer bị tắt
    ''' </summary>
    Public Function RejectOnOffLayer(ByVal _ids As ObjectIdCollection) As ObjectIdCollection
        ' Empty input returns an empty collection without opening a transaction.
        Dim _outids As New ObjectIdCollection
        If _ids.Count = 0 Then Return _outids
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim idsOFF As New ObjectIdCollection
            ' Off layers are gathered first so that each entity needs only one lookup. Only IsOff
            ' is tested, so frozen layers are kept.
            Dim layt As LayerTable = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
            For Each idd In layt
                Dim _lay As LayerTableRecord = TryCast(tr.GetObject(idd, OpenMode.ForRead), LayerTableRecord)
                If _lay.IsOff Then               'kiểm tra layer đó có bị tắt không
                    idsOFF.Add(idd)
                End If
            Next

            For Each idd As ObjectId In _ids
                ' Every id must be an Entity, because LayerId is read without a null check.
                Dim ent As Entity = TryCast(tr.GetObject(idd, OpenMode.ForRead), Entity)
                'kiểm tra đối tượng đó có layer id ở trong ObjectIdCollection chứa các layer có trạng thái Off không
                If Not idsOFF.Contains(ent.LayerId) Then _outids.Add(idd)
            Next
            tr.Commit()
        End Using

        Return _outids
    End Function

    ''' <summary>
    ''' hàm chọn các đối tượng theo bộ lọc và tra về ObjectIdCollection
    ''' </summary>
    ''' <param name="pairs">các cặp giá trị vd:  0,"Line",-4,"<>"xem help TypedValue</param>
    Public Function SelectFiltered(ByVal ParamArray pairs() As Object) As ObjectIdCollection
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Dim lstTypeValues As New List(Of TypedValue)
        ' pairs is a flat list of group code, value. The bound Count - 2 drops a trailing unpaired
        ' item. Example: (0, "LINE", 8, "0") gives two TypedValues.
        For i As Integer = 0 To pairs.Length - 1 - 1 Step 2            'gán các giá trị  con trỏ tham chiếu
            ' Each code must convert to Integer.
            lstTypeValues.Add(New TypedValue(CInt(pairs(i)), pairs(i + 1)))
        Next
        ' gọi hàm chọn các đối tựơng theo các bộ lọc đã cho
        Dim perSelect As PromptSelectionResult = ed.GetSelection(New SelectionFilter(lstTypeValues.ToArray))

        Dim ids As New ObjectIdCollection
        ' Anything other than OK gives an empty collection. Off layers are not filtered here.
        If perSelect.Status = PromptStatus.OK Then
            ids = perSelect.Value.IDS
        End If
        Return ids
    End Function

    ''' <summary>
    ''' Hàm chọn các đối tượng theo bộ lọc sf và bỏ qua các đối tượng trên layer bị tắt . 
    ''' trả về ObjectIdCollection
    ''' </summary>
    Public Function [Select](ByVal sf As SelectionFilter, Optional ByVal ejectOffLayer As Boolean = True) As ObjectIdCollection
        Dim _ids As New ObjectIdCollection
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Dim perSelect As PromptSelectionResult = ed.GetSelection(sf)
        If perSelect.Status = PromptStatus.OK Then
            _ids = perSelect.IDS
            ' Entities on off layers are dropped by default.
            If ejectOffLayer Then _ids = RejectOnOffLayer(_ids)
        End If
        Return _ids
    End Function

    ''' <summary>
    ''' Hàm chọn các đối tượng tự do và bỏ qua các đối tượng trên layer bị tắt . 
    ''' trả về ObjectIdCollection
    ''' </summary>
    Public Function [Select](Optional ByVal ejectOffLayer As Boolean = True) As ObjectIdCollection
        Dim _ids As New ObjectIdCollection
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Dim perSelect As PromptSelectionResult = ed.GetSelection()
        If perSelect.Status = PromptStatus.OK Then
            _ids = perSelect.Value.IDS
            If ejectOffLayer Then _ids = RejectOnOffLayer(_ids)
        End If
        Return _ids
    End Function



    ''' <summary>
    ''' Hàm bất thường , Sử dụng PromptSelectionOptions, SelectionFilter, PromptStatus.
    ''' </summary>
    ''' <param name="kw">Là chuỗi keywords</param>
    Public Function [Select](ByVal pso As PromptSelectionOptions, ByVal sf As SelectionFilter, ByRef ids As ObjectIdCollection, ByRef kw As String) As PromptStatus
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' Stays Cancel for any non-OK result and for any exception other than the keyword one.
        Dim retval As PromptStatus = PromptStatus.Cancel
        Try
            AddHandler pso.KeywordInput, AddressOf pso_KeywordInput
        Catch
        End Try
        Try
            Dim per = ed.GetSelection(pso, sf)
            If per.Status = PromptStatus.OK Then
                ids = per.Value.IDS
                retval = PromptStatus.OK
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' ErrorStatus.OK marks the keyword throw. Real AutoCAD errors carry other statuses and
            ' leave Cancel.
            If ex.ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus.OK Then
                kw = ex.Message
                retval = PromptStatus.Keyword
            End If
        Catch ex As Exception
            ' Don't know what it is, so let it go
        End Try

        Return retval
    End Function

    ''' <summary>
    ''' Hàm dùng trong đối tượng PromptSelectionOptions, Ví dụ ở trên 
    ''' </summary>
    Private Sub pso_KeywordInput(ByVal sender As Object, ByVal e As SelectionTextInputEventArgs)
        ' The keyword text is carried in the exception message. ErrorStatus.OK tags the exception
        ' for the catch in Select.
        Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.OK, e.Input)
    End Sub

    ''' <summary>
    ''' Hàm bất thường , Sử dụng PromptSelectionOptions, SelectionFilter, PromptStatus.
    ''' </summary>
    ''' <param name="kw">Là chuỗi keywords</param>
    Public Function [Select](ByVal pso As PromptSelectionOptions, ByVal sf As SelectionFilter, ByRef ids As ObjectIdCollection, ByRef kw As String, vie As Boolean) As PromptStatus
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim retval As PromptStatus = PromptStatus.Cancel
        Try
            AddHandler pso.KeywordInput, AddressOf pso_KeywordInput
            Dim str = pso.Keywords.GetDisplayString(True)
            ' The prompts end with the keyword list so the user sees the choices.
            pso.MessageForAdding = If(vie, vbLf + "Lựa chọn đối tượng hoặc ", vbLf + "Add objects or ") + str
            pso.MessageForRemoval = If(vie, vbLf + "Bỏ chọn đối tượng hoặc ", vbLf + "Remove objects from selection or ") + str
        Catch
        End Try
        Try
            Dim per = ed.GetSelection(pso, sf)
            If per.Status = PromptStatus.OK Then
                ids = per.Value.IDS
                retval = PromptStatus.OK
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            If ex.ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus.OK Then
                kw = ex.Message
                retval = PromptStatus.Keyword
            End If
        Catch ex As Exception
            ' Don't know what it is, so let it go
        End Try

        Return retval
    End Function
    ''' <summary>
    ''' Hàm chọn các đối tượng trên màn hình , trả về ObjectIdCollection
    ''' </summary>
    ''' <param name="cross">biến xác định chọn cạnh 2 điểm hoặc 1 hcn (viewsize*4)</param>
    Public Function OnScreen(ByVal cross As Boolean, ByVal sf As SelectionFilter, pt As Point3d, dx As Double, dy As Double) As ObjectIdCollection
        ' A zero dx defaults to 4 × VIEWSIZE, and a zero dy defaults to half of dx. Example:
        ' VIEWSIZE 100 gives an 800 × 400 box centred on pt.
        If dx = 0 Then dx = 4 * Sysvar.GetDouble("VIEWSIZE")
        If dy = 0 Then dy = 0.5 * dx
        Dim pp = pt
        ' Z is forced to 0 on both corners.
        Dim ptmin As New Point3d(pp.X - dx, pp.Y - dy, 0)
        Dim ptmax As New Point3d(pp.X + dx, pp.Y + dy, 0)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim perSelect As PromptSelectionResult
        If cross Then
            ' A crossing window takes anything touching the box, while a plain window takes only
            ' objects wholly inside. Both see only what is drawn in the current view.
            perSelect = ed.SelectCrossingWindow(ptmin, ptmax, sf)
        Else
            perSelect = ed.SelectWindow(ptmin, ptmax, sf)
        End If
        Return perSelect.Value.IDS
    End Function

    ''' <summary>
    ''' Ham may chọn các đối tượng trên màn hình trả về ObjectIdCollection, Nếu k nhập dx, dy thi tính theo VIEWCTR
    ''' </summary>
    Public Function OnScreen(Optional ByVal cross As Boolean = True, Optional ByVal sf As SelectionFilter = Nothing, Optional ByVal dx As Double = 0, Optional ByVal dy As Double = 0) As ObjectIdCollection
        ' Unlike the overload taking pt, one zero resets both values, so a dx given alone is
        ' discarded.
        If dx = 0 OrElse dy = 0 Then
            dx = 4 * Sysvar.GetDouble("VIEWSIZE")
            dy = 0.5 * dx
        End If
        ' The box is centred on the current view centre.
        Dim pp = Sysvar.Point3d("VIEWCTR")
        Dim ptmin As New Point3d(pp.X - dx, pp.Y - dy, 0)
        Dim ptmax As New Point3d(pp.X + dx, pp.Y + dy, 0)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim perSelect As PromptSelectionResult
        If cross Then
            perSelect = ed.SelectCrossingWindow(ptmin, ptmax, sf)
        Else
            perSelect = ed.SelectWindow(ptmin, ptmax, sf)
        End If
        Return perSelect.Value.IDS
    End Function
    ''' <summary>
    ''' Ham may chọn các đối tượng trên màn hình trả về ObjectIdCollection
    ''' </summary>
    Public Function OnScreen(ByVal p1 As Point3d, p2 As Point3d, Optional ByVal cross As Boolean = True, Optional ByVal sf As SelectionFilter = Nothing) As ObjectIdCollection
        ' p1 and p2 are any two opposite corners.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim perSelect As PromptSelectionResult
        If cross Then
            perSelect = ed.SelectCrossingWindow(p1, p2, sf)
        Else
            perSelect = ed.SelectWindow(p1, p2, sf)
        End If
        Return perSelect.Value.IDS
    End Function
End Module
End Namespace
