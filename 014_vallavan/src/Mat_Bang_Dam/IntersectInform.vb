' Records a point where two database objects meet, keeping both objects, their ObjectIds and a
' two-item collection of those ids; the parameterless constructor leaves every property unset.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Namespace Mat_bang_dam
Public Class IntersectInform
  Public Property Point() As Point3d
  Public Property ObjectId1() As ObjectId
  Public Property ObjectId2() As ObjectId
  Public Property DBObject1() As DBObject
  Public Property DBObject2() As DBObject
  Public Property IdsAll As ObjectIdCollection
  Public Sub New()
  End Sub
  ''' <summary>
  ''' Both objects must be non-null because their ObjectId is read here; IdsAll always holds
  ''' Object1's id first, then Object2's.
  ''' </summary>
  Sub New(p As Point3d, Object1 As DBObject, Object2 As DBObject)
    Point = p
    DBObject1 = Object1
    DBObject2 = Object2
    ObjectId1 = Object1.ObjectId
    ObjectId2 = Object2.ObjectId
    Dim Ids As New ObjectIdCollection()
    Ids.Add(ObjectId1)
    Ids.Add(ObjectId2)
    IdsAll = Ids
  End Sub
End Class
End Namespace
