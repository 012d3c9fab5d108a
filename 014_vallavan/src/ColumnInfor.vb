' ColumnInfor holds a rectangular column's name, size (B by H) and offsets (Left, Bottom) from its
' insertion point, and stores them as XData under XName on the outline polyline. The Curve
' constructor reads that XData back. ReadColumn builds an instance from text fields.
' GenerateColumn turns it into an offset rectangle and stamps the XData. GenerateColumns places
' one copy per point inside a single transaction, hatches each copy and links the hatch to its
' outline by XData.
Imports System.Linq
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Xml.Serialization

Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Runtime

Public Class ColumnInfor

    Public ObjectId As ObjectId = ObjectId.Null

    Public ObjectIdCollection As New ObjectIdCollection
    Public Property Location As Point3d


    Public Const XText = "MIVELIA.VHH.COL.TXT"
    Public Const XDim = "MIVELIA.VHH.COL.DIM"
    Public Const XLeader = "MIVELIA.VHH.COL.LEA"
    Public Const XName = "MIVELIA.VHH.COL"
    Public Const XNameHatch = "MIVELIA.VHH.HAT"
    Public Const XNameGrid = "MIVELIA.VHH.GRI"


    Public Property Story As String
    Public Property Label As String
    Public Property PropFrame As String

    ''' <summary>
    ''' The Curve constructor adds the instance itself to this list.
    ''' </summary>
    Public Cols As List(Of ColumnInfor) = New List(Of ColumnInfor)
    Public Sub New()

    End Sub

    Public Sub New(cv As Curve)


        Cols.Add(Me)

        ObjectId = cv.ObjectId
        ObjectIdCollection.Add(ObjectId)
        Me.Curve = cv

        ' The value indices used below sit one above the order Save writes, because entry 0 of an
        ' application's XData is the application name: 1 Name, 2 B, 3 H, 4 Left, 5 Bottom, 6
        ' Position.
        Dim RB As ResultBuffer = cv.GetXDataForApplication(ColumnInfor.XName)
        If RB Is Nothing Then
            Exit Sub

        End If
        Dim TV() As TypedValue = RB.AsArray
        If TV.Length > 1 Then
            Me.Name = TV(1).Value.ToString
        End If

        If TV.Length > 6 Then
            Me.Position = TV(6).Value
        End If

        ' The stored position is kept only if Mat_bang_dam.Coords.Inside accepts it for this
        ' outline; otherwise the centre of the bounding box is used. The check also runs when
        ' there was no index 6 and Position is still the origin.
        If Not Mat_bang_dam.Coords.Inside(Me.Position, Coordinates(cv)) Then Me.Position = Center(cv.Bounds.Value)


        ' The length guard ensures indices 2 to 5 exist; any value that fails to parse becomes 0.
        If TV.Length > 5 Then
            Double.TryParse((TV(2).Value.ToString), Me.B)
            Double.TryParse((TV(3).Value.ToString), Me.H)
            Double.TryParse((TV(4).Value.ToString), Me.Left)
            Double.TryParse((TV(5).Value.ToString), Me.Bottom)
        End If
        Dim cls As Point3dCollection = Coordinates(cv)
        If cls.Count > 3 Then
        End If

        Count = 1
    End Sub


    Public Curve As Curve


    Public B As Double = 0
    Public H As Double = 0
    Public Left As Double = 0           ' cach tuong
    Public Bottom As Double = 0         ' cao do duoi

    Public Name As String = ""
    Public Position As Point3d = Point3d.Origin
    Public Count As Integer = 1


    ''' <summary>
    ''' Values are written in the order the Curve constructor reads them back.
    ''' </summary>
    Public Sub Save(ent As Entity)
        AddXdata(ent, XName, {Me.Name, Me.B, Me.H, Me.Left, Me.Bottom, Me.Position})
    End Sub
    Public Function FullName() As String
        ' Sizes are rounded to whole numbers, e.g. Name "C1", B 300.4, H 500 gives "C1 (300x500)".
        Return Name & " (" & B.ToString("0") & "x" & H.ToString("0") & ")"
    End Function
End Class


Module ColumnInforExtensions
    Public Function ReadColumn(frm As frm_MBKC, name As String, b0 As String, h0 As String, l0 As String, bt0 As String) As ColumnInfor
        Dim cl As New ColumnInfor
        ' Fields that fail to parse become 0, so an empty box yields a zero-sized column.
        Double.TryParse((b0), cl.B)
        Double.TryParse((h0), cl.H)
        Double.TryParse((l0), cl.Left)
        Double.TryParse((bt0), cl.Bottom)
        cl.Name = name
        Return cl
    End Function

    Public Function GenerateColumn(cl As ColumnInfor) As Polyline
        Dim objs As New DBObjectCollection
        Dim plColumn As Polyline
        ' Shifting by (-Left, -Bottom) puts the insertion point Left in from the left edge and
        ' Bottom up from the bottom edge. For example, B 400, H 600, Left 200 and Bottom 300 give
        ' corners (-200,-300) and (200,300), centred on the origin.
        plColumn = Curves.FromExtents(Point3d.Origin, New Point3d(cl.B, cl.H, 0))

        Dim moveColumn As Matrix3d = Matrix3d.Displacement(New Vector3d(-cl.Left, -cl.Bottom, 0))
        plColumn.TransformBy(moveColumn)
        ' XData is written before the caller moves the shape, so Position must already hold the
        ' target point.
        cl.Save(plColumn)

        Return plColumn
    End Function
    Public Function GenerateColumns1(cl As ColumnInfor) As DBObjectCollection
        Dim objs As New DBObjectCollection
        Dim plColumn As Polyline = New Polyline
        plColumn = Curves.FromExtents(Point3d.Origin, New Point3d(cl.B, cl.H, 0))

        Dim moveColumn As Matrix3d = Matrix3d.Displacement(New Vector3d(-cl.Left, -cl.Bottom, 0))
        plColumn.TransformBy(moveColumn)
        cl.Save(plColumn)
        If plColumn Is Nothing Then Return objs
        objs.Add(plColumn)


        ' Text height is 5% of B+H, e.g. 400+600 gives 50; the B in the format is a literal
        ' prefix, so 400 prints as "B400.00".
        Dim dbt As New DBText With {
            .Height = 0.05 * (cl.B + cl.H),
            .TextString = cl.B.ToString("B0.00")
        }
        ' The label is centred along the bottom edge using its measured width, then gets the same
        ' offset as the outline.
        dbt.Position = New Point3d(0.5 * (cl.B - (dbt.GeometricExtents.MaxPoint.X - dbt.GeometricExtents.MinPoint.X)), 0.025 * (cl.B), 0).TransformBy(moveColumn)
        objs.Add(dbt)

        dbt = New DBText With {
            .Height = 0.05 * (cl.B + cl.H),
            .TextString = cl.H.ToString("H0.00")
        }
        dbt.Position = New Point3d(-0.025 * (cl.H), 0.5 * (cl.H - 0.5 * dbt.GeometricExtents.MaxPoint.Y - dbt.GeometricExtents.MinPoint.Y), 0).TransformBy(moveColumn)
        ' The H label turns a quarter turn so it reads up the left side.
        dbt.Rotation = Math.PI / 2
        objs.Add(dbt)

        dbt = New DBText With {
            .Height = 0.05 * (cl.B + cl.H),
            .TextString = cl.Left.ToString("C0.00"),
            .Position = New Point3d(0.1 * (cl.Left), cl.H + (0.1 * (cl.Left)), 0),
            .Rotation = Math.PI / 4
       }

        Dim ln As Line
        ln = New Line(New Point3d((cl.B), cl.H, 0), New Point3d((cl.B + 0.5 * (cl.Left)), cl.H + (0.5 * (cl.Left)), 0))
        ln.ColorIndex = 251
        ln = New Line(New Point3d(0, cl.H, 0), New Point3d((0.5 * (cl.Left)), cl.H + (0.5 * (cl.Left)), 0))
        ln.ColorIndex = 251
        ln = New Line(New Point3d((cl.B), 0, 0), New Point3d((cl.B + 0.5 * (cl.Left)), (0.5 * (cl.Left)), 0))
        ln.ColorIndex = 251
        ln = New Line(New Point3d((0.5 * (cl.Left)), cl.H + (0.5 * (cl.Left)), 0), New Point3d((cl.B + 0.5 * (cl.Left)), cl.H + (0.5 * (cl.Left)), 0))
        ln.ColorIndex = 251
        ln = New Line(New Point3d((cl.B + 0.5 * (cl.Left)), (0.5 * (cl.Left)), 0), New Point3d((cl.B + 0.5 * (cl.Left)), cl.H + (0.5 * (cl.Left)), 0))
        ln.ColorIndex = 251

        Return objs
    End Function
    Public Function GenerateColumns(cl As ColumnInfor, ParamArray pts() As Point3d) As Dictionary(Of Point3d, ObjectId)
        Dim plid = New Dictionary(Of Point3d, ObjectId)
        Dim cdb As Database = HostApplicationServices.WorkingDatabase
        Dim idsHatch As New ObjectIdCollection

        Debug.Print("GenerateColumns: try to generate at " & Mat_bang_dam.EDs.ToXY(pts))
        EDs.WriteLine("GenerateColumns: try to generate at " & Mat_bang_dam.EDs.ToXY(pts), "")

        Using tr As Transaction = cdb.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = TryCast(tr.GetObject(cdb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            For Each pt As Point3d In pts
                Dim plCol As Polyline
                ' The shared mdl_mongdon.pt and cl.Position both end up holding the last point
                ' processed.
                mdl_mongdon.pt = pt
                ' Setting Position first means the saved XData records the world insertion point,
                ' which the Curve constructor later tests against the outline.
                cl.Position = mdl_mongdon.pt
                plCol = GenerateColumn(cl)
                SetLayer(plCol, "LA.BT")
                ' Moves the outline from around the origin to around pt.
                plCol.TransformBy(Matrix3d.Displacement(mdl_mongdon.pt.GetAsVector))
                Debug.Print("GenerateColumns: generate at pt" & Mat_bang_dam.EDs.ToXY(mdl_mongdon.pt))
                ' A point already in the dictionary is skipped and its polyline disposed, so each
                ' key maps to the first column drawn there.
                If (Not plid.ContainsKey(mdl_mongdon.pt)) Then
                    plid.Add(mdl_mongdon.pt, ms.AppendEntity(plCol))
                    Debug.Print("New column at " & Mat_bang_dam.EDs.ToXY(mdl_mongdon.pt) & " " & Mat_bang_dam.EDs.ToXY(CType(plCol, Entity)))
                    tr.AddNewlyCreatedDBObject(plCol, True)
                    Dim htColumn As Hatch = AddHatchs.NewHatch(plCol.ObjectId, tr, ms, "SOLID", 256, 1, 0)
                    SetLayer(htColumn, "LA.KHAC")
                    ' The hatch's XData stores the id of its outline polyline.
                    AddXdata(htColumn, ColumnInfor.XNameHatch, {plCol.ObjectId})
                    idsHatch.Add(htColumn.ObjectId)
                Else
                    Debug.Print(" plid.ContainsKey(pt)" & Mat_bang_dam.EDs.ToXY(mdl_mongdon.pt))
                    plCol.Dispose()
                End If
            Next
            tr.Commit()

        End Using
        If idsHatch.Count > 0 Then
            ' Runs after Commit, so the hatches already exist in the database when their draw
            ' order changes.
            DrawOrders.MoveToBottom(idsHatch)
        End If
        Return plid
    End Function

End Module
