' Point-ordering helpers and column drawing for BeamInfor. The collection-returning
' GenerateColumns builds a B by H rectangle offset by Left and Bottom, plus size labels. The
' extension overload places that rectangle at each given point in the current space inside one
' transaction, and hatches each one. CauKienInfor is a plain holder for a block reference with its
' name, quantity and steel list.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module BeamInforExtensions
  <System.Runtime.CompilerServices.Extension>
  Function IsUpperLeftOf(p1 As Point3d, p2 As Point3d) As Boolean
    Return p1.Dist2d(p1.GetUpperLeft(p2)) < 0.00001
  End Function
  <System.Runtime.CompilerServices.Extension>
  Function GetUpperLeft(p1 As Point3d, p2 As Point3d) As Point3d
    If p1.X < p2.X - 0.00001 Then Return p1
    If p1.X.Eq(p2.X, 0.00001) Then
      If p1.Y < p2.Y - 0.001 Then
        Return p1
      Else
        Return p2
      End If
    End If
    Return p2
  End Function
  <System.Runtime.CompilerServices.Extension>
  Function GetLowerRight(p1 As Point3d, p2 As Point3d) As Point3d
    Return p1.GetUpperLeft(p2).Far(p1, p2)
  End Function
  ''' <summary>
  ''' Item 0 of the result is the rectangle, and the extension overload relies on that order.
  ''' </summary>
  Function GenerateColumns(cl As BeamInfor) As DBObjectCollection
    Dim dbObjs = New DBObjectCollection()
    Dim pl = Curves.FromExtents(Point3d.Origin, New Point3d(cl.B, cl.H, 0))
    With cl
      ' Shifts the box so that its local point (Left, Bottom) sits at the origin. For example,
      ' with Left 0.1 and B 0.3, X runs from -0.1 to 0.2.
      Dim M = Matrix3d.Displacement(New Vector3d(-.Left, -.Bottom, 0))
      pl.TransformBy(M)
      .SaveTo(pl)
      If pl Is Nothing Then Return dbObjs
      dbObjs.Add(pl)

      'Text
      Dim TextB = New DBText() With {.Height = 0.05 * (cl.B + cl.H), .TextString = cl.B.ToString("B0.00")}
      With TextB
        ' The B label is centred across the width using its own measured extents and placed just
        ' above the bottom edge, then moved by the same shift as the rectangle.
        .Position = New Point3d(0.5 * cl.B - 0.5 * (.GeometricExtents.MaxPoint.X - .GeometricExtents.MinPoint.X), 0.025 * cl.B, 0).TransformBy(M)
      End With
      dbObjs.Add(TextB)

      Dim TextH = New DBText() With {.Height = 0.05 * (cl.B + cl.H), .TextString = cl.H.ToString("H0.00")}
      With TextH
        ' The H label is centred vertically, rotated a quarter turn and set just left of the box.
        .Position = New Point3d(-0.025 * cl.H, 0.5 * cl.H - 0.5 * (.GeometricExtents.MaxPoint.Y - .GeometricExtents.MinPoint.Y), 0).TransformBy(M)
        .Rotation = Math.PI / 2
      End With
      dbObjs.Add(TextH)

      Dim TextL = New DBText() With {.Height = 0.05 * (cl.B + cl.H), .TextString = cl.Left.ToString("C0.00")}
      With TextL
        .Position = New Point3d(0.1 * cl.Left, cl.H + 0.1 * cl.Left, 0)
        .Rotation = Math.PI / 4

        Dim Line1 As Line = New Line(New Point3d(cl.B, cl.H, 0), New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0.0))
        Line1.ColorIndex = 251
        Line1 = New Line(New Point3d(0, cl.H, 0), New Point3d(0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0.0))
        Line1.ColorIndex = 251
        Line1 = New Line(New Point3d(cl.B, 0, 0), New Point3d(cl.B + 0.5 * cl.Left, 0.5 * cl.Left, 0.0))
        Line1.ColorIndex = 251
        Line1 = New Line(New Point3d(0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0), New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0.0))
        Line1.ColorIndex = 251
        Line1 = New Line(New Point3d(cl.B + 0.5 * cl.Left, 0.5 * cl.Left, 0), New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0.0))
        Line1.ColorIndex = 251


      End With
      Return dbObjs

    End With
  End Function
  <System.Runtime.CompilerServices.Extension>
  Function GenerateColumns(cl As BeamInfor, ParamArray pts() As Point3d) As ObjectId
    Dim IdResult = ObjectId.Null
    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim ids = New ObjectIdCollection()
    Using tr As Transaction = db.TransactionManager.StartTransaction()
      Dim curSpace = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
      For Each pt In pts
        ' The shared mdl_mongdon.pt and cl.Position are overwritten on every pass, so after the
        ' call they hold the last point.
        mdl_mongdon.pt = pt
        cl.Position = mdl_mongdon.pt
        Dim dbObjs = GenerateColumns(cl)
        Dim pl = TryCast(dbObjs(0), Polyline)
        ' Returning here leaves the Using block without Commit, so the transaction is aborted when
        ' disposed.
        If pl Is Nothing Then Return IdResult
        pl.SetLayer("LA.BT")
        pl.TransformBy(Matrix3d.Displacement(mdl_mongdon.pt.GetAsVector))
        IdResult = curSpace.AppendEntity(pl)
        tr.AddNewlyCreatedDBObject(pl, True)

        ' The hatch is built from the rectangle just appended and is tagged under MIVELIA.MBD.HAT
        ' with that rectangle's id, which links the two.
        Dim hat = AddHatchs.NewHatch(pl.ObjectId, tr, curSpace)
        hat.SetLayer("LA.KHAC")
        hat.AddXdata("MIVELIA.MBD.HAT", pl.ObjectId)
        ids.Add(hat.ObjectId)
      Next
      tr.Commit()
    End Using
    Return IdResult
  End Function
End Module
End Namespace

Namespace Mat_bang_dam
''' <summary>
''' Holds a block reference with its name, quantity text and steel list; the empty constructor
''' leaves Steels as Nothing until it is assigned.
''' </summary>
Public Class CauKienInfor
  Public BlockReference As BlockReference
  Public Property TenCK() As String
  Public Property SoluongCK() As String
  Public Property Steels() As List(Of SteelInfor)
  Public Sub New()
  End Sub
End Class
End Namespace
