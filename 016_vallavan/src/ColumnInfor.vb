' Stores column records as xdata on AutoCAD curves and builds column outlines from them.
' ColumnInfor reads its fields back from the XName xdata on a curve, and Save writes them in a
' fixed argument order, so the two must change together. The module turns text values into a
' ColumnInfor and builds an outline offset by Left and Bottom. GenerateColumns places one outline
' per point in the current space in a single transaction, adds a solid hatch that records the
' outline's id, and passes the hatches to DrawOrders.MoveToBottom after the commit.
Imports System.Math
Imports System.Windows
Imports System.Collections.Generic
Imports vallavan.Mat_Bang_Dam
Imports sxcad.sxcadVariables
Imports sxcad.CurveExtensions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Diagnostics

Public Class ColumnInfor
    Public Const SOLID As String = "MIVELIA.MBD.ColumnInfor.3DSOLID"
    Public Const Line3d As String = "MIVELIA.MBD.ColumnInfor.3DLINE"
    Public ObjectId As ObjectId = ObjectId.Null
    Public ObjectIdCollection As New ObjectIdCollection
    Property Location As Point3d
    Property Story As String
    Property Label As String
    Property Prefix As String = ""
    '
    Public Const XText As String = "MIVELIA.VHH.COL.TXT"
    Public Const XDim As String = "MIVELIA.VHH.COL.DIM"
    Public Const XLeader As String = "MIVELIA.VHH.COL.LEA"
    Public Const XName As String = "MIVELIA.VHH.COL"
    Public Const XNameHatch As String = "MIVELIA.VHH.HAT"
    Public Const XNameGrid As String = "MIVELIA.VHH.GRI"
    Public Cols As New List(Of ColumnInfor)
    Property PropFrame As String
    Public Curve As Curve
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Reads xdata values by index and skips slot 0, the registered application name in AutoCAD
    ''' xdata. The slots are 1 name, 2–5 B, H, Left and Bottom (read only when at least six values
    ''' exist), 6 position, 7 height, 8 prefix and 9 circle flag. Each slot is read only when the
    ''' buffer is long enough, so a shorter record keeps the defaults for the missing fields. A
    ''' value that fails TryParse becomes 0.
    ''' </summary>
    Public Sub New(cv As Curve)
        Cols.Add(Me)
        ObjectId = cv.ObjectId
        ObjectIdCollection.Add(ObjectId)
        Curve = cv
        Dim data As ResultBuffer = cv.GetXDataForApplication(XName)
        If data IsNot Nothing Then
            Dim lst As TypedValue() = data.AsArray
            If lst.Length > 1 Then Name = lst(1).Value.ToString
            If lst.Length > 6 Then Position = lst(6).Value
            If lst.Length > 5 Then
                Double.TryParse(lst(2).Value.ToString, B)
                Double.TryParse(lst(3).Value.ToString, H)
                Double.TryParse(lst(4).Value.ToString, Left)
                Double.TryParse(lst(5).Value.ToString, Bottom)
            End If
            ' Height starts from the UI text box and is replaced by slot 7 when that slot exists.
            ' If slot 7 does not parse, Height ends up 0, not the text box value.
            Double.TryParse(MyCommands.taocotwpf.tbChieuCaoCot.Text, Height)
            If lst.Length > 7 Then Double.TryParse(lst(7).Value.ToString, Height)
            If lst.Length > 8 Then Prefix = lst(8).Value
            If lst.Length > 9 Then
                Dim circleFlag As Integer = 0
                Integer.TryParse(lst(9).Value.ToString, circleFlag)
                ' Any nonzero flag converts to True, and 0 or an unparseable flag gives False.
                Circle = circleFlag
            End If
            Dim pts As Point3dCollection = Curves.Coordinates(cv)
            If pts.Count > 3 Then
            End If
        End If
        Count = 1
    End Sub
    Public Property B As Double = 0
    Public Property H As Double = 0
    Public Property Circle As Boolean = False
    Public Property Solid3d As Solid3d

    Public Height As Double = 0
    Public Left As Double = 0
    Public Bottom As Double = 0
    Public Name As String = ""
    Public Position As Point3d = Point3d.Origin
    Public Count As Integer = 1
    Sub Save(ent As Entity)
        ' This argument order must match the slot indexes read in New(cv).
        Xdatas.AddXdata(ent, XName, Name, B, H, Left, Bottom, Position, Height, Prefix, Circle)
    End Sub
    ''' <summary>
    ''' B is used as the diameter for circles. For example, Name "C1", B 300 and H 400 give "C1
    ''' (300x400)", and a circle with B 500 gives "C1 (500)". The "0" format rounds, so 299.6 shows
    ''' as 300.
    ''' </summary>
    Function FullName() As String
        If Circle Then
            Return Name & " (" & B.ToString("0") & ")"
        Else
            Return Name & " (" & B.ToString("0") & "x" & H.ToString("0") & ")"
        End If
    End Function
End Class
Module ColumnInforExtensions
    ''' <summary>
    ''' Any size string that does not parse leaves that value at 0. Height comes from the same UI
    ''' text box that the curve constructor uses.
    ''' </summary>
    Function ReadColumn(frm As frm_MBKC, name As String, b0 As String, h0 As String, l0 As String, bt0 As String) As ColumnInfor
        Dim cl As New ColumnInfor
        Double.TryParse(b0, cl.B)
        Double.TryParse(h0, cl.H)
        Double.TryParse(l0, cl.Left)
        Double.TryParse(bt0, cl.Bottom)
        Double.TryParse(MyCommands.taocotwpf.tbChieuCaoCot.Text, cl.Height)
        cl.Name = name
        Return cl
    End Function
    ''' <summary>
    ''' With no curve, the outline is built in local coordinates. A circle of radius B/2 is centred
    ''' at (B/2,B/2) so it fills the 0..B square, otherwise Curves.FromExtents spans (0,0)–(B,H).
    ''' The outline is then shifted by (-Left,-Bottom). For example, B=300, H=400, Left=150 and
    ''' Bottom=200 give a span from (-150,-200) to (150,200), centred on the origin. A supplied
    ''' curve is not moved and only gets its xdata rewritten.
    ''' </summary>
    Function GenerateColumn(cl As ColumnInfor, Optional cv As Curve = Nothing) As Curve
        Dim dbos As New DBObjectCollection
        Dim o As Curve = cv
        If o Is Nothing Then
            o = If(cl.Circle, New Circle(New Point3d(0.5 * cl.B, 0.5 * cl.B, 0), Vector3d.ZAxis, 0.5 * cl.B), Curves.FromExtents(Point3d.Origin, New Point3d(cl.B, cl.H, 0)))
        End If

        If cv Is Nothing Then
            Dim mtx As Matrix3d = Matrix3d.Displacement(New Vector3d(-cl.Left, -cl.Bottom, 0))
            o.TransformBy(mtx)
        End If
        cl.Save(o)

        Return o
    End Function
    ''' <summary>
    ''' Builds the outline with Save applied, plus a B label along the bottom and an H label rotated
    ''' 90° on the left side. Text height is 0.05*(B+H), so 300 by 400 gives 35. Each label's
    ''' extents are measured before it is positioned so it can be centred on its side.
    ''' </summary>
    Function GenerateColumns1(cl As ColumnInfor) As DBObjectCollection
        Dim dbos As New DBObjectCollection
        Dim pline As Polyline = Curves.FromExtents(Point3d.Origin, New Point3d(cl.B, cl.H, 0))
        Dim mtx As Matrix3d = Matrix3d.Displacement(New Vector3d(-cl.Left, -cl.Bottom, 0))
        pline.TransformBy(mtx)
        cl.Save(pline)
        If pline Is Nothing Then Return dbos
        dbos.Add(pline)

        Dim t As New DBText
        t.Height = 0.05 * (cl.B + cl.H)
        t.TextString = cl.B.ToString("B0.00")
        t.Position = New Point3d(0.5 * cl.B - 0.5 * (t.GeometricExtents.MaxPoint.X - t.GeometricExtents.MinPoint.X), 0.025 * cl.B, 0).TransformBy(mtx)
        dbos.Add(t)

        t = New DBText
        t.Height = 0.05 * (cl.B + cl.H)
        t.TextString = cl.H.ToString("H0.00")
        t.Position = New Point3d(-0.025 * cl.H, 0.5 * cl.H - 0.5 * (t.GeometricExtents.MaxPoint.Y - t.GeometricExtents.MinPoint.Y), 0).TransformBy(mtx)
        t.Rotation = PI / 2
        dbos.Add(t)

        t = New DBText
        t.Height = 0.05 * (cl.B + cl.H)
        t.TextString = cl.Left.ToString("C0.00")
        t.Position = New Point3d(0.1 * cl.Left, cl.H + 0.1 * cl.Left, 0)
        t.Rotation = PI / 4

        Dim l = New Line(New Point3d(cl.B, cl.H, 0), New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0))
        l.ColorIndex = 251
        l = New Line(New Point3d(0, cl.H, 0), New Point3d(0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0))
        l.ColorIndex = 251
        l = New Line(New Point3d(cl.B, 0, 0), New Point3d(cl.B + 0.5 * cl.Left, 0.5 * cl.Left, 0))
        l.ColorIndex = 251
        l = New Line(New Point3d(0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0), New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0))
        l.ColorIndex = 251
        l = New Line(New Point3d(cl.B + 0.5 * cl.Left, 0.5 * cl.Left, 0), New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0))
        l.ColorIndex = 251
        Return dbos
    End Function

    ''' <summary>
    ''' Passing Nothing makes every point get a freshly built outline.
    ''' </summary>
    Function GenerateColumns(cl As ColumnInfor, ParamArray pts As Point3d()) As Dictionary(Of Point3d, ObjectId)
        Return GenerateColumns(cl, CType(Nothing, Curve), pts)
    End Function
    Function GenerateColumns(cl As ColumnInfor, cv As Curve, ParamArray pts As Point3d()) As Dictionary(Of Point3d, ObjectId)
        Dim plids As New Dictionary(Of Point3d, ObjectId)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim hatchcollection As New ObjectIdCollection
        Debug.Print("GenerateColumns: try to generate at " & Mat_Bang_Dam.EDs.ToXY(pts))
        EDs.WriteLine("GenerateColumns: try to generate at " & Mat_Bang_Dam.EDs.ToXY(pts), "")
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' Opens the current space, model or paper, for write so entities can be appended to
            ' it.
            Dim ms As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each pt As Point3d In pts
                ' Position is set before GenerateColumn so that Save stores each point in that
                ' outline's xdata.
                cl.Position = pt
                Dim o As Curve = GenerateColumn(cl, cv)
                Tbls.SetLayer(o, mdl_setup_sxcad.LA_BT())
                ' New outlines are built around the origin and then moved to pt, while a supplied
                ' curve stays where it is.
                If cv Is Nothing Then o.TransformBy(Matrix3d.Displacement(pt.GetAsVector))
                Debug.Print("GenerateColumns: generate at pt" & Mat_Bang_Dam.EDs.ToXY(pt))
                ' For duplicate points, the first outline wins. A later new outline was never
                ' added to the database, so it is disposed.
                If Not plids.ContainsKey(pt) Then
                    plids.Add(pt, ms.AppendEntity(o))
                    Debug.Print("New column at " & Mat_Bang_Dam.EDs.ToXY(pt) & " " & Mat_Bang_Dam.EDs.ToXY(CType(o, Entity)))
                    tr.AddNewlyCreatedDBObject(o, True)
                    ' The hatch is created from the outline's boundary, and its xdata stores the
                    ' outline id so the two can be linked.
                    Dim h As Hatch = AddHatchs.NewHatch(o.ObjectId, tr, ms, "SOLID", 256, 1, 0)
                    Tbls.SetLayer(h, mdl_setup_sxcad.LA_KHAC())
                    Xdatas.AddXdata(h, ColumnInfor.XNameHatch, o.ObjectId)
                    hatchcollection.Add(h.ObjectId)
                Else
                    Debug.Print(" plid.ContainsKey(pt)" & Mat_Bang_Dam.EDs.ToXY(pt))
                    If cv Is Nothing Then o.Dispose()
                End If

            Next

            tr.Commit()
        End Using
        ' Runs after the commit, once the hatch ids refer to committed objects.
        If hatchcollection.Count > 0 Then DrawOrders.MoveToBottom(hatchcollection)
        Return plids
    End Function
End Module
